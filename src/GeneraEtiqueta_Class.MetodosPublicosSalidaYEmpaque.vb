' Public entry points that check their arguments, copy them into shared fields of the partial
' class, run a configuration load, and then hand off to a private routine that builds label or
' list text and writes it to a file. Every public method first resets _Err and _ErrorStr, so the
' error state of the previous call is cleared before validation. The private builders do not take
' most of their data as arguments; they read the fields set here (_IDBodega, _IDCompania,
' _EtiquetaMaestra, _NumeroArchivo, _Extension and others). The order is therefore fixed:
' validate, assign fields, load configuration, then generate. The two list builders query
' RegistroSurtido and lay out fixed-width text reports, and _ArchivoEtiquetaEmpaqueTemp composes
' the output file name from printer, user, label type and numbering.
Option Strict Off
Option Explicit On

Imports LORSANIX.General_Module
Imports LORSANIX.DBNew_Module

Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Validates and stores the data for a retail dispatch label, then loads the dispatch
    ''' configuration and generates it. sOrdenCompra2 and sOrdenCompra3 are the only text arguments
    ''' not checked, so either may be empty.
    ''' </summary>
    Public Sub EtiquetaSalidaRetail(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoSalida As Integer, ByVal sIDUsuario As String, ByVal sOrdenCompra1 As String, ByVal sOrdenCompra2 As String, ByVal sOrdenCompra3 As String, ByVal dFecha As Date, ByVal sBultos As String, ByVal sFactura As String, ByVal sPallet As String, ByVal sProveedor As String, ByVal sDestino As String)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.Salida

        ' Validation does not stop at the first failure: every check runs, _Err stays True once
        ' any check fails, and each failing check overwrites _ErrorStr. The caller therefore sees
        ' only the message of the last failing check. For example, with IDBodega 0 and Destino
        ' empty, the message is "Falta el Destino".
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If iIDTipoSalida = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoSalida"
        End If
        ' Comparing a String to Nothing with = treats Nothing as an empty string, so both Nothing
        ' and "" fail this check.
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If sOrdenCompra1 = Nothing Then
            _Err = True
            _ErrorStr = "Falta el OrdenCompra1"
        End If
        ' For a Date, Nothing is the default value of midnight on 1 January of year 1, so only
        ' that exact value is rejected.
        If dFecha = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Fecha"
        End If
        If sBultos = Nothing Then
            _Err = True
            _ErrorStr = "Falta el numero de Bultos"
        End If
        If sFactura = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Factura"
        End If
        If sPallet = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Pallet"
        End If
        If sProveedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Proveedor"
        End If
        If sDestino = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Destino"
        End If

        ' Fields are assigned only when all checks pass, so a failed call leaves the values from
        ' any earlier call in place.
        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDTipoSalida = iIDTipoSalida
            _IDUsuario = sIDUsuario
            _OrdenCompra1 = sOrdenCompra1
            _OrdenCompra2 = sOrdenCompra2
            _OrdenCompra3 = sOrdenCompra3
            ' The Date is converted by General_Module.ConvierteFecha before storage instead of
            ' being kept as a Date.
            _Fecha = General_Module.ConvierteFecha(dFecha)
            _Bultos = sBultos
            _Factura = sFactura
            _Pallet = sPallet
            _Proveedor = sProveedor
            _Destino = sDestino
            ' The print level is fixed at 2 for this label, before the configuration load runs.
            _IDNivelImpresionEtiqueta = 2
            _ConfiguracionSurtido()
            ' Label generation runs only when the Err flag reports no failure from
            ' _ConfiguracionSurtido.
            If Not Err Then
                _EtiquetaSalidaRetail()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a packing label from values the caller already holds and returns the label text
    ''' through CadenaEtiqueta. It writes the label to a file only when _Imprime is True. The ByRef
    ''' parameters after _Imprime are only read here; none of them is assigned back to the caller.
    ''' </summary>
    Public Sub ReimprimeEtiquetaEmpaque(ByVal lIDBodega As Long, _
                                        ByVal lIDCompania As Long, _
                                        ByVal lNombreCompania As String, _
                                        ByVal sIDUsuario As String, _
                                        ByVal lIDDocumentoSalida As String, _
                                        ByVal lEtiquetaMaestra As String, _
                                        ByVal lIDDestino As String, _
                                        ByVal lNombreDestino As String, _
                                        ByVal lEtiquetaEmpaque As String, _
                                        ByVal lIDTipoSalida As String, _
                                        ByVal lIDAnden As String, _
                                        ByVal lCalleNumero As String, _
                                        ByVal lColoniaPoblacion As String, _
                                        ByVal lDelegacionMunicipio As String, _
                                        ByVal lEstadoFederativo As String, _
                                        ByVal lCodigoPostal As String, _
                                        ByVal lPesoTeorico As String, _
                                        ByVal lPesoBascula As String, _
                                        ByVal lNumeroEtiqueta As Integer, _
                                        ByVal lNumeroEtiquetas As Integer, _
                                        ByVal lNombreTipoSalida As String, _
                                        ByVal lFechaHora As Date, _
                                        ByVal lTelefono As String, _
                                        ByVal LRfc As String, _
                                        ByVal lNombreBascula As String, _
                                        ByRef CadenaEtiqueta As String, _
                                        ByVal _Imprime As Boolean, _
                                        ByRef _lIDEmbarque As String, _
                                        ByRef _lObservacion As String, _
                                        ByRef _lNota1 As String, _
                                        ByRef _lNota2 As String, _
                                        ByRef _lFacturaCliente As String, _
                                        ByRef _lUsuarioSurtio As String, _
                                        ByRef _lIDProducto As String, _
                                        ByRef _lCantidad As Double, _
                                        Optional ByVal _lIDEtiqueta As Integer = 0)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.Empaque

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If lNombreCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el NombreCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        ' The address fields, lNombreTipoSalida, lFechaHora, lTelefono and LRfc are not validated,
        ' so they may arrive empty.
        If lIDDocumentoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta la EtiquetaEmpaque"
        End If
        If lEtiquetaMaestra = Nothing Then
            _Err = True
            _ErrorStr = "Falta la EtiquetaMaestra"
        End If
        If lIDDestino = Nothing Then
            _Err = True
            _ErrorStr = "Falta la IDDestino"
        End If
        If lNombreDestino = Nothing Then
            _Err = True
            _ErrorStr = "Falta la NombreDestino"
        End If
        If lEtiquetaEmpaque = Nothing Then
            _Err = True
            _ErrorStr = "Falta la EtiquetaEmpaque"
        End If
        If lIDTipoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta la IDTipoSalida"
        End If
        If lIDAnden = Nothing Then
            _Err = True
            _ErrorStr = "Falta la IDAnden"
        End If
        If lPesoTeorico = Nothing Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If
        If lPesoBascula = Nothing Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If
        ' For Integer arguments, Nothing means 0, so a label number of 0 is rejected the same way
        ' as a missing one.
        If lNumeroEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If
        If lNumeroEtiquetas = Nothing Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If
        If lNombreBascula = Nothing Then
            _Err = True
            _ErrorStr = "Falta el NombreBascula"
        End If


        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _NombreCompania = lNombreCompania
            _IDUsuario = sIDUsuario
            _IDDocumentoSalida = lIDDocumentoSalida
            _EtiquetaMaestra = lEtiquetaMaestra
            _IDDestino = lIDDestino
            _NombreDestino = lNombreDestino
            _sEtiquetaEmpaque = lEtiquetaEmpaque
            ' The dispatch type arrives as text and is converted with CInt. Validation above only
            ' rejects an empty value, so a non-numeric string causes CInt to throw here.
            _IDTipoSalida = CInt(lIDTipoSalida)
            _IDAnden = lIDAnden
            _CalleNumero = lCalleNumero
            _ColoniaPoblacion = lColoniaPoblacion
            _DelegacionMunicipio = lDelegacionMunicipio
            _EstadoFederativo = lEstadoFederativo
            _CodigoPostal = lCodigoPostal
            _PesoTeorico = lPesoTeorico
            _PesoBascula = lPesoBascula
            _NumeroDeEtiqueta = lNumeroEtiqueta
            _NumeroDeEtiquetas = lNumeroEtiquetas
            _NombreTipoSalida = lNombreTipoSalida
            _FechaHora = lFechaHora
            _Telefono = lTelefono
            _RFC = LRfc
            _NombreBascula = lNombreBascula
            _IDEmbarque = _lIDEmbarque
            _Observacion = _lObservacion
            _Nota1 = _lNota1
            _Nota2 = _lNota2
            _Factura = _lFacturaCliente
            _UsuarioSurtio = _lUsuarioSurtio
            _IDEtiqueta = _lIDEtiqueta
            _IDProducto = _lIDProducto
            _Cantidad = _lCantidad

            ' With the default _lIDEtiqueta of 0, the warehouse-company configuration is loaded
            ' with True. Passing a non-zero label ID skips that load and uses whatever
            ' configuration the fields already hold.
            If _IDEtiqueta = 0 Then
                _ConfiguracionBodegaCompania(True)
            End If
            ' _DetalleEtiqueta writes the label text into the caller's CadenaEtiqueta, and that
            ' same string is what gets printed.
            _DetalleEtiqueta(CadenaEtiqueta)
            If Not Err Then
                If _Imprime Then
                    ' The print call always uses file number 1 and the Empaque type.
                    _ArchivoEtiquetaEmpaque(CadenaEtiqueta, TipoEtiqueta.Empaque, 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requests a batch of lNumeroEtiquetas packing labels. It loads the warehouse-company
    ''' configuration with False, then calls _EtiquetaEmpaque. A count of 0 is rejected; negative
    ''' counts pass the check.
    ''' </summary>
    Public Sub EtiquetaEmpaque(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal lNumeroEtiquetas As Long)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.Empaque

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If lNumeroEtiquetas = 0 Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If

        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUsuario = sIDUsuario
            _NumeroEtiquetas = lNumeroEtiquetas

            _ConfiguracionBodegaCompania(False)
            If Not Err Then
                _EtiquetaEmpaque()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same checks and configuration load as EtiquetaEmpaque; it differs only in calling
    ''' _EtiquetaEmpaqueNoImpresion at the end.
    ''' </summary>
    Public Sub EtiquetaEmpaqueNoImpresion(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal lNumeroEtiquetas As Long)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.Empaque

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If lNumeroEtiquetas = 0 Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If

        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUsuario = sIDUsuario
            _NumeroEtiquetas = lNumeroEtiquetas

            _ConfiguracionBodegaCompania(False)
            If Not Err Then
                _EtiquetaEmpaqueNoImpresion()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Has the same validation and configuration load as EtiquetaEmpaqueNoImpresion, but reports
    ''' its outcome as a Boolean. It returns the result of _EtiquetaEmpaqueNoImpresionmgh on
    ''' success, and False when validation fails or the configuration step sets Err.
    ''' </summary>
    Public Function EtiquetaEmpaqueNoImpresionmgh(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal lNumeroEtiquetas As Long) As Boolean
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.Empaque

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If lNumeroEtiquetas = 0 Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If

        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUsuario = sIDUsuario
            _NumeroEtiquetas = lNumeroEtiquetas

            _ConfiguracionBodegaCompania(False)
            If Not Err Then
                Return _EtiquetaEmpaqueNoImpresionmgh()
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Prints the packing list for one packing label. The label is stored in _EtiquetaMaestra
    ''' because _ListaDeEmpaque reads the master label from that field. This method does not set
    ''' _TipoDatos, so that field keeps its value from any earlier call.
    ''' </summary>
    Public Sub ListaDeEmpaque(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal lEtiquetaEmpaque As String, Optional ByVal NEtiquetas As Integer = 1, Optional ByVal NArchivo As Integer = 1)

        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If lEtiquetaEmpaque = Nothing Then
            _Err = True
            _ErrorStr = "Falta la EtiquetaEmpaque"
        End If

        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUsuario = sIDUsuario
            _EtiquetaMaestra = lEtiquetaEmpaque
            ' NEtiquetas and NArchivo default to 1. The stored _NumeroArchivo persists after the
            ' call and later affects file naming in _ArchivoEtiquetaEmpaqueTemp.
            _NumeroDeEtiquetas = NEtiquetas
            _NumeroArchivo = NArchivo
            ' No configuration step runs between field assignment and this check, so the list is
            ' built whenever Err is False at this point.
            If Not Err Then
                _ListaDeEmpaque()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prints the picking list for a master label. Unlike ListaDeEmpaque, it passes the label to
    ''' _ListaDeSurtido as an argument rather than through _EtiquetaMaestra.
    ''' </summary>
    Public Sub ListaDesurtido(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal EtiquetaMaestra As String, Optional ByVal NEtiquetas As Integer = 1, Optional ByVal NArchivo As Integer = 1)
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If EtiquetaMaestra = Nothing Then
            _Err = True
            _ErrorStr = "Falta la EtiquetaMaestra"
        End If

        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUsuario = sIDUsuario
            _NumeroDeEtiquetas = NEtiquetas
            _NumeroArchivo = NArchivo
            If Not Err Then
                _ListaDeSurtido(EtiquetaMaestra)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Decides whether a picking list should be printed for a dispatch document. It looks up the
    ''' document's IDTipoSalida, then the ImprimirListaSurtido setting configured for that type. It
    ''' returns True only when the setting equals "SI". It returns False for any other value and
    ''' whenever either query throws. The connection object is disposed in Finally on every path.
    ''' </summary>
    Private Function validaImprimeListaSurtido(ByVal IDDocumentoSalida As String) As Boolean
        Dim obj As New DBNew_Class
        Dim IDTipoSalida As String = Nothing

        Try
            ' Single quotes are doubled before the value is placed inside the SQL literal, so a
            ' value such as O'Neil stays one string literal.
            IDTipoSalida = obj.ObtienePrimerDato("SELECT top 1 IDTipoSalida FROM DocumentoSalida WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'")
            If (obj.ObtienePrimerDato("SELECT TOP 1 ImprimirListaSurtido FROM ConfiguracionSurtido WHERE IDTipoSalida = '" & Replace(IDTipoSalida, "'", "''") & "'")) = "SI" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            obj.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Builds a fixed-width picking report for a master label and writes it through
    ''' _ArchivoEtiqueta. It first collects the dispatch documents and destination linked to the
    ''' label, then sums picked quantities per product and dock. Nothing is written when either
    ''' query returns no rows, or when printing is disabled for the first document's dispatch type.
    ''' </summary>
    Private Sub _ListaDeSurtido(ByVal EtiquetaMaestra As String)
        Dim obj As New DBNew_Class
        Dim ds As DataSet = Nothing
        Dim dt As DataTable = Nothing
        Dim dsl As DataSet
        Dim i As Integer = 0
        Dim ListaDeProductos As String
        Dim Linea As String = ""
        Dim Documentos As String = ""
        Dim IDDestino As String = Nothing
        Dim Destino As String = Nothing
        Dim contaFilas As Integer = 0

        ListaDeProductos = "SELECT DS.IDDestino,D.Nombre,RS.IDDocumentoSalida" & vbCrLf
        ListaDeProductos = ListaDeProductos & " FROM RegistroSurtido RS" & vbCrLf
        ListaDeProductos = ListaDeProductos & "	 INNER JOIN DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida" & vbCrLf
        ListaDeProductos = ListaDeProductos & "	 INNER JOIN Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        ListaDeProductos = ListaDeProductos & "	 INNER JOIN TransConjunto H on RS.IDDocumentoSalida = H.IDdocumentoSalida" & vbCrLf
        ' Only picking rows whose joined TransConjunto transaction type is 5 or 42 count toward
        ' the documents and destination. The product query further down has no such filter.
        ListaDeProductos = ListaDeProductos & " WHERE RS.EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "' AND IDTipoTransaccion IN(5,42)" & vbCrLf
        ListaDeProductos = ListaDeProductos & " GROUP BY DS.IDDestino,D.Nombre,RS.IDDocumentoSalida" & vbCrLf

        dsl = obj.ObtienConsulta(ListaDeProductos)
        If (dsl.Tables(0).Rows.Count > 0) Then
            ' Only the first document returned is checked for the print setting. If several
            ' documents share the label, their dispatch types are not checked individually.
            If validaImprimeListaSurtido(dsl.Tables(0).Rows(0)("IDDocumentoSalida").ToString()) Then
                For Each dr As DataRow In dsl.Tables(0).Rows
                    ' Document IDs are joined with a trailing comma, which is then removed. For
                    ' example, D1 and D2 give "D1,D2,", trimmed to "D1,D2". The contaFilas guard
                    ' avoids calling Remove on an empty string.
                    Documentos = Documentos & dr("IDDocumentoSalida").ToString() & ","
                    contaFilas = contaFilas + 1
                Next
                If contaFilas > 0 Then
                    Documentos = Documentos.Remove(Documentos.Length - 1)
                End If

                ' The destination shown in the header comes from the first row only, even when the
                ' grouping returns several destinations.
                IDDestino = dsl.Tables(0).Rows(0)("IDDestino").ToString()
                Destino = dsl.Tables(0).Rows(0)("Nombre").ToString()

                ListaDeProductos = "SELECT RS.IDProducto,P.Nombre,RS.IDAnden,SUM(RS.CantidadSurtida) CantidadSurtida FROM RegistroSurtido RS" & vbCrLf
                ListaDeProductos = ListaDeProductos & " INNER JOIN Producto P on RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto" & vbCrLf
                ListaDeProductos = ListaDeProductos & " WHERE RS.EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'" & vbCrLf
                ListaDeProductos = ListaDeProductos & " GROUP BY RS.IDProducto,P.Nombre,RS.IDAnden" & vbCrLf

                ' Quantities are summed per product, name and dock across all documents on the
                ' master label.
                ds = obj.ObtienConsulta(ListaDeProductos)
                dt = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        ' The header block is emitted before row 0 and again before row 35 only,
                        ' not on every 35th row. With 80 products, headers appear above the 1st
                        ' and 36th lines and nowhere else. The header's dock is taken from the row
                        ' being printed at that point.
                        If i = 0 Or i = 35 Then
                            Linea = Linea & "--------------------------------------------------------------------------------"
                            Linea = Linea & vbCrLf
                            Linea = Linea & "Cliente: " & IDDestino & " " & Destino
                            Linea = Linea & vbCrLf
                            Linea = Linea & "Etiqueta Maestra:    " & EtiquetaMaestra
                            Linea = Linea & vbCrLf
                            Linea = Linea & "Documento(s) Salida: " & Documentos
                            Linea = Linea & vbCrLf
                            ' This line reads the IDUsuario member, while the packing list builder
                            ' uses the _IDUsuario field.
                            Linea = Linea & "Usuario: " & IDUsuario
                            Linea = Linea & vbCrLf
                            Linea = Linea + ("Anden: " & dt.Rows(i)("IDAnden"))
                            Linea = Linea & vbCrLf
                            Linea = Linea & "--------------------------------------------------------------------------------"
                            Linea = Linea & vbCrLf
                            Linea = Linea & "IDProducto" & vbTab & "Nombre" & vbTab & vbTab & vbTab & vbTab & vbTab & "          Cant.Surtida"
                            Linea = Linea & vbCrLf
                            Linea = Linea & "--------------------------------------------------------------------------------"
                        End If
                        Linea = Linea & vbCrLf
                        ' Columns are padded to widths 14, 55 and 6. PadRight and PadLeft only add
                        ' spaces and never cut text, so longer values push the following columns
                        ' to the right.
                        Linea = Linea & dt.Rows(i)("IDProducto").ToString.PadRight(14, " ")
                        Linea = Linea & " " & dt.Rows(i)("Nombre").ToString.PadRight(55, " ")
                        Linea = Linea & " " & dt.Rows(i)("CantidadSurtida").ToString.PadLeft(6, " ")

                        i = i + 1
                    Next
                    Linea = Linea & vbCrLf
                    _ArchivoEtiqueta(Linea, TipoEtiqueta.Empaque, 1)
                End If
            End If
        End If
        ' The DataSets and the connection object are disposed after either outcome of the row
        ' checks. The table object is disposed separately from its DataSet.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        obj.Dispose()
        obj = Nothing
    End Sub


    ''' <summary>
    ''' Builds the packing list text for _EtiquetaMaestra within the current _IDCompania and
    ''' _IDBodega, and writes it through _ArchivoEtiqueta. There is one line per document, product
    ''' and units-per-box combination, followed by a grand total of units.
    ''' </summary>
    Private Sub _ListaDeEmpaque()
        Dim obj As New DBNew_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim i As Integer = 0
        Dim ListaDeSurtir As String
        Dim Linea As String = ""
        Dim CantidadTotal, CantidadXproducto As Double

        CantidadTotal = 0
        CantidadXproducto = 0

        ' The CASTs to NVARCHAR of lengths 68, 14, 13 and 24 cut the warehouse name, product ID,
        ' EAN13 and product name at those lengths in the query itself. This keeps the fixed-width
        ' columns below aligned. The NOLOCK hints make SQL Server read without taking shared
        ' locks, so rows still being written can be included.
        ListaDeSurtir = "SELECT CAST(B.NOMBRE AS NVARCHAR(68)) NOMBREBODEGA,D.NOMBRE NOMBREDESTINO,RS.ETIQUETAMAESTRA,DS.IDDOCUMENTOSALIDA,"
        ListaDeSurtir = ListaDeSurtir & " 	CAST(P.IDPRODUCTO AS NVARCHAR(14))IDPRODUCTO,CAST(P.EAN13 AS NVARCHAR(13))EAN13,"
        ListaDeSurtir = ListaDeSurtir & "     CAST(P.NOMBRE AS NVARCHAR(24))NOMBREPRODUCTO,SUM(RS.CANTIDADSURTIDA)CANTIDAD,C.UnidadXCaja"
        ListaDeSurtir = ListaDeSurtir & " FROM REGISTROSURTIDO RS(NOLOCK)"
        ListaDeSurtir = ListaDeSurtir & " 	INNER JOIN PRODUCTO P(NOLOCK)ON P.IDCOMPANIA=RS.IDCOMPANIA AND P.IDPRODUCTO=RS.IDPRODUCTO"
        ListaDeSurtir = ListaDeSurtir & " 	INNER JOIN BODEGA B(NOLOCK)ON B.IDBODEGA=RS.IDBODEGA"
        ListaDeSurtir = ListaDeSurtir & " 	INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDCOMPANIA=RS.IDCOMPANIA AND DS.IDBODEGA=RS.IDBODEGA AND DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA"
        ListaDeSurtir = ListaDeSurtir & " 	INNER JOIN DESTINO D(NOLOCK)ON D.IDDESTINO=DS.IDDESTINO"
        ListaDeSurtir = ListaDeSurtir & "     INNER JOIN Conjunto C(NOLOCK) ON RS.IDConjunto=C.IDConjunto and C.IDBodega=RS.IDBodega and C.IDCompania=RS.IDCompania"
        ListaDeSurtir = ListaDeSurtir & " WHERE RS.ETIQUETAMAESTRA='" & Replace(_EtiquetaMaestra, "'", "''") & "'"
        ' The company and warehouse IDs are numeric, so they are concatenated without quotes.
        ListaDeSurtir = ListaDeSurtir & "      AND RS.IDCOMPANIA=" & _IDCompania.ToString & " AND RS.IDBODEGA=" & _IDBodega.ToString
        ListaDeSurtir = ListaDeSurtir & " GROUP BY CAST(B.NOMBRE AS NVARCHAR(68)),D.NOMBRE,RS.ETIQUETAMAESTRA,DS.IDDOCUMENTOSALIDA,"
        ListaDeSurtir = ListaDeSurtir & " 	CAST(P.IDPRODUCTO AS NVARCHAR(14)),CAST(P.EAN13 AS NVARCHAR(13)),CAST(P.NOMBRE AS NVARCHAR(24)),C.UnidadXCaja"

        ds = obj.ObtienConsulta(ListaDeSurtir)
        dt = ds.Tables(0)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                ' A header is written before row 0 and before row 100 only. The document number in
                ' the header comes from the row at that point, so when several documents share the
                ' label, later documents' rows appear under the first document's header.
                If i = 0 Or i = 100 Then
                    Linea &= "Almacen Demo" & Space(44) & "www.almacen-demo.example"
                    Linea &= vbCrLf
                    Linea &= vbCrLf
                    Linea &= "*********LISTA DE EMPAQUE / PACKING LIST *************"
                    Linea &= vbCrLf
                    ' The date is printed with the "Short Date" named format, which follows the
                    ' current culture.
                    Linea &= dt.Rows(i)("NOMBREBODEGA").ToString.PadRight(63, " ") & " " & Format(Now(), "Short Date").ToString()
                    Linea &= vbCrLf
                    Linea += "Destino:   " + dt.Rows(i)("NOMBREDESTINO")
                    Linea &= vbCrLf
                    Linea += "Empaque:   " + dt.Rows(i)("ETIQUETAMAESTRA")
                    Linea &= vbCrLf
                    Linea &= "Usuario:   " + _IDUsuario
                    Linea &= vbCrLf
                    Linea &= "**************************************************************************"
                    Linea &= vbCrLf
                    Linea &= vbCrLf
                    Linea += "Documento de Salida: " + dt.Rows(i)("IDDOCUMENTOSALIDA")
                    Linea &= vbCrLf
                    Linea &= "**************************************************************************"
                    Linea &= vbCrLf
                    Linea &= "Clave        EAN13          Descripción       Cantidad   UxCaja    Cajas"
                    Linea &= vbCrLf
                    Linea &= "**************************************************************************"
                End If
                ' Cajas is the quantity divided by units per box as a Double. For example, 48 / 12
                ' gives 4, and 50 / 12 gives about 4.17, printed with all its decimals. A
                ' UnidadXCaja of 0 yields Infinity (or NaN for 0 / 0) rather than an exception,
                ' while a null value makes CDbl throw.
                CantidadXproducto = CDbl(dt.Rows(i)("CANTIDAD")) / CDbl(dt.Rows(i)("UnidadXCaja"))

                ' A line break is added both before and after each product line, so the lines are
                ' separated by a blank line.
                Linea &= vbCrLf
                Linea &= dt.Rows(i)("IDPRODUCTO").ToString.PadRight(12, " ")
                Linea &= dt.Rows(i)("EAN13").ToString.PadRight(16, " ")
                Linea &= dt.Rows(i)("NOMBREPRODUCTO").ToString.PadRight(24, " ")
                Linea &= dt.Rows(i)("CANTIDAD").ToString.PadLeft(8, " ")
                Linea &= dt.Rows(i)("UnidadXCaja").ToString.PadLeft(7, " ")
                Linea &= CantidadXproducto.ToString.PadLeft(10, " ")
                ' The total adds units, not boxes. For example, rows of 48 and 50 give 98.
                CantidadTotal += CDbl(dt.Rows(i)("CANTIDAD"))

                Linea &= vbCrLf

                i = i + 1
            Next
            Linea &= Space(46) & "________"
            Linea &= vbCrLf
            ' "##,##0.00" groups thousands and keeps two decimals, so 1234.5 prints as "1,234.50".
            ' PadLeft(8) does not cut longer totals.
            Linea &= Space(29) & "Cantidad Total:   " + CantidadTotal.ToString("##,##0.00").PadLeft(8, " ")
            _ArchivoEtiqueta(Linea, TipoEtiqueta.Empaque, 1)
        End If
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        obj.Dispose()
        obj = Nothing
    End Sub


    ''' <summary>
    ''' Prepares a truck-load label run for a master-label type and count, using the warehouse-only
    ''' configuration. The type is stored in _IDTipoEtiquetaMaestra for _CargaCamion to read.
    ''' </summary>
    Public Sub CargaCamion(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal iIDTipoEtiquetaMaestra As Integer, ByVal lNumeroEtiquetas As Long)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.CargaCamion

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If lNumeroEtiquetas = 0 Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If
        If iIDTipoEtiquetaMaestra = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoEtiquetaMaestra"
        End If

        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUsuario = sIDUsuario
            _NumeroEtiquetas = lNumeroEtiquetas
            _IDTipoEtiquetaMaestra = iIDTipoEtiquetaMaestra

            _ConfiguracionBodega()
            If Not Err Then
                _CargaCamion()
            End If
        End If
    End Sub

    ''' <summary>
    ''' This overload builds the truck-load label for one master label and returns the text and file
    ''' extension to the caller instead of taking a type and count. The master label is stored in
    ''' _IDConjunto, which is the field _CargaCamionSinSecuencia works from.
    ''' </summary>
    Public Sub CargaCamion(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal sEtiquetaMaestra As String, ByRef sCadenaEtiqueta As String, ByRef sExtension As String)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.CargaCamion

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If sEtiquetaMaestra = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Etiqueta Maestra"
        End If

        If Not _Err Then
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUsuario = sIDUsuario
            _IDConjunto = sEtiquetaMaestra
            _ConfiguracionBodega()
            If Not Err Then
                _CargaCamionSinSecuencia(sCadenaEtiqueta)
                If Not Err Then
                    ' The extension is copied out only after the label text was built without
                    ' error. On failure, sExtension keeps the caller's value.
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes caller-supplied text as a packing document with file number 1. There is no validation
    ''' and no reset of _Err, so it runs with whatever error state and fields are left from earlier
    ''' calls.
    ''' </summary>
    Public Sub ListaDeEmpaquesEnEmbarque(ByVal CadenaEtiqueta As String)
        _ArchivoEtiqueta(CadenaEtiqueta, TipoEtiqueta.Empaque, 1)
    End Sub

    ''' <summary>
    ''' Passes the caller's text and file number on to the temporary packing-file writer.
    ''' </summary>
    Public Sub generaEtiquetaEmpaqueTemp(ByVal CadenaEtiqueta As String, ByVal iNumeroArchivo As Integer)
        _ArchivoEtiquetaEmpaqueTemp(CadenaEtiqueta, TipoEtiqueta.Empaque, iNumeroArchivo)
    End Sub


    ''' <summary>
    ''' Writes label text to a file whose name is built from the printer, user, label-type segment,
    ''' _IDEtiqueta, file number and extension.
    ''' </summary>
    Private Sub _ArchivoEtiquetaEmpaqueTemp(ByVal CadenaEtiqueta As String, ByVal iIDTipoEtiqueta As TipoEtiqueta, Optional ByVal iNumeroArchivo As Integer = 1)
        ' A stored _NumeroArchivo other than 1 overrides the argument. For example, after
        ' ListaDeEmpaque with NArchivo 3, a call passing 5 still writes file number 3. With the
        ' stored value at 1, the argument is used.
        If _NumeroArchivo <> 1 Then
            iNumeroArchivo = _NumeroArchivo
        End If
        Dim sNombreArchivoCompleto As String, sSegmentoNombreArchivoCompleto As String = Nothing
        ' _TipoEtiqueta supplies the file-name segment for the label type. The rest of the method
        ' runs only if that call leaves _Err False.
        _TipoEtiqueta(iIDTipoEtiqueta, sSegmentoNombreArchivoCompleto)
        Dim sIDImpresora As String = Nothing
        If Not _Err Then
            ' An explicitly set IDImpresora takes precedence. Otherwise the user's printer is
            ' resolved by _UsuarioImpresora, which can also set _Err and stop the write.
            If IDImpresora = Nothing Then
                _UsuarioImpresora(sIDImpresora)
            Else
                sIDImpresora = IDImpresora
            End If
            If Not _Err Then
                ' A missing extension defaults to ".txt". Because the default is stored in
                ' _Extension, it also applies to later writes on the same instance.
                If _Extension = Nothing Then
                    _Extension = ".txt"
                End If
                ' Parts are concatenated with no separators. For example, printer "P1", user "U1",
                ' segment "EMP", label 0 and file 2 give "P1U1EMP02.txt".
                sNombreArchivoCompleto = sIDImpresora & IDUsuario & sSegmentoNombreArchivoCompleto & CStr(_IDEtiqueta) & iNumeroArchivo.ToString & _Extension
                _GeneraEtiqueta(CadenaEtiqueta, sNombreArchivoCompleto)
            End If
        End If
    End Sub

End Class
