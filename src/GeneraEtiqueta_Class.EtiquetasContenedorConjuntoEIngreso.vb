' Builds label text for containers, sets (conjuntos), package configurations and receiving
' documents, and writes it out through _ArchivoEtiqueta. Each loader sets key properties on a
' helper entity object and runs its select. On success it copies the result into this class's
' underscore fields; on failure it copies the helper's Err and ErrorStr into _Err and _ErrorStr.
' Those fields are shared state, so the copy must finish before _DatosDocumentoIngreso,
' _DatosProducto, _DetalleEtiqueta or _NivelImpresion run. Label text builds up in a local string
' passed ByRef through each step and is written once at the end, or in numbered batches for
' receipt detail lines. An error set anywhere stops the loops and blocks the file write.
Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

#Region "Métodos"
    ''' <summary>
    ''' Draws one sequence number per requested label, loads that container and appends its label
    ''' text. After the loop it always runs _Procesa, then writes a single Contenedor label file
    ''' only if no error was set. The loop stops at the first failure from the sequence, the
    ''' container loader or the detail step.
    ''' </summary>
    Private Sub _ControlaContenedor()
        '
        ' Controla el proceso de generar etiquetas por Contenedor
        '
        Dim SecuenciaContenedor_cls As New LORSANIX.Secuencia_Class(LORSANIX.Secuencia_Class.Entidad.SecuenciaContenedor)
        ' CadenaEtiqueta starts as Nothing and collects the text for every label in the loop
        ' before the single write after it.
        Dim CadenaEtiqueta As String
        '
        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        '
        SecuenciaContenedor_cls.IDBodega = IDBodega
        SecuenciaContenedor_cls.IDCompania = IDCompania
        '
        For i As Integer = 1 To NumeroEtiquetas
            ' Each pass produces a new container ID; with NumeroEtiquetas = 3 the loop asks for
            ' three IDs, one per pass.
            _IDContenedor = SecuenciaContenedor_cls.GeneraSecuencia()
            '
            If Not SecuenciaContenedor_cls.Err Then
                '
                'Obtiene los datos del contenedor
                '
                _Contenedor()
                '
                If _Err Then
                    ' Leaving the loop here skips the detail step for this container, but _Procesa
                    ' below still runs; only the file write checks _Err.
                    Exit For
                End If
                '
                '
                ' Obtiene los datos de la etiqueta a generar
                '
                _DetalleEtiqueta(CadenaEtiqueta)
                '
                If Err Then Exit For
                '
            Else
                ' The sequence helper's error state is copied so the caller sees why no ID was
                ' produced.
                _Err = SecuenciaContenedor_cls.Err()
                _ErrorStr = SecuenciaContenedor_cls.ErrorStr()
                '
                Exit For
            End If
        Next
        '
        'Procesa la información
        '
        Call _Procesa()
        '
        If Not _Err Then
            ' File number 1 is passed because the container path writes all of its labels into one
            ' file.
            Call _ArchivoEtiqueta(CadenaEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Contenedor, 1)
        End If
        '
        SecuenciaContenedor_cls = Nothing
    End Sub
    ''' <summary>
    ''' Finds the label layout set up for the current warehouse, company and container type, stores
    ''' its IDEtiqueta and loads that layout through _DatosEtiqueta. On failure the helper's error
    ''' is copied and no layout is loaded.
    ''' </summary>
    Private Sub _ConfiguracionContenedor()
        '
        Dim ConfiguracionContenedor_cls As New LORSANIX.ConfiguracionContenedor_Class
        '
        ConfiguracionContenedor_cls.IDBodega = IDBodega
        ConfiguracionContenedor_cls.IDCompania = IDCompania
        ConfiguracionContenedor_cls.IDTipoContenedor = IDTipoContenedor
        ConfiguracionContenedor_cls.SeleccionaProceso()
        '
        If Not ConfiguracionContenedor_cls.Err Then
            '
            _IDEtiqueta = ConfiguracionContenedor_cls.IDEtiqueta
            '
            _DatosEtiqueta()
        Else
            _Err = ConfiguracionContenedor_cls.Err
            _ErrorStr = ConfiguracionContenedor_cls.ErrorStr
        End If
        '
        ConfiguracionContenedor_cls = Nothing
    End Sub
    ''' <summary>
    ''' Loads one container by IDContenedor and copies its identity, owner, tolerance and dimension
    ''' fields. It then appends label detail NumeroEtiquetas times to the ByRef string. For example,
    ''' with NumeroEtiquetas = 2 the same container's detail is appended twice, and appending stops
    ''' early if an error is set.
    ''' </summary>
    Private Sub _Contenedor(ByRef CadenaEtiqueta As String)
        '
        'Obtiene los datos del contenedor para imprimir
        '
        Dim Contenedor_cls As New LORSANIX.Contenedor_Class
        '
        Contenedor_cls.IDContenedor = IDContenedor
        Contenedor_cls.SeleccionaProceso()
        '
        If Not Contenedor_cls.Err Then
            '
            _IDContenedor = Contenedor_cls.IDContenedor
            ' IDs and display names both come from the same record and overwrite whatever an
            ' earlier call left in these shared fields.
            _NombreContenedor = Contenedor_cls.Nombre
            _IDBodega = Contenedor_cls.IDBodega
            _NombreBodega = Contenedor_cls.NombreBodega
            _IDCompania = Contenedor_cls.IDCompania
            _NombreCompania = Contenedor_cls.NombreCompania
            _IDTipoContenedor = Contenedor_cls.IDTipoContenedor
            _NombreTipoContenedor = Contenedor_cls.NombreTipoContenedor
            _Tolerancia = Contenedor_cls.Tolerancia
            '
            _Peso = Contenedor_cls.Peso
            ' The measures are stored before the detail loop, so each appended label uses this
            ' container's values.
            _Largo = Contenedor_cls.Largo
            _Ancho = Contenedor_cls.Ancho
            _Alto = Contenedor_cls.Alto
            _Volumen = Contenedor_cls.Volumen
            '
            For i As Integer = 1 To NumeroEtiquetas()
                '
                _DetalleEtiqueta(CadenaEtiqueta)
                '
                If Err Then Exit For
            Next
        Else
            _Err = Contenedor_cls.Err
            _ErrorStr = Contenedor_cls.ErrorStr
        End If
        '
        Contenedor_cls = Nothing
    End Sub
    ''' <summary>
    ''' Loads one set by IDConjunto and copies the record into the shared fields. It then loads the
    ''' parent receiving document, the product data and finally the label at the print level. When
    ''' bPreingreso is True the pre-receipt query is used instead of the key query. Each later step
    ''' runs only if the one before it left no error.
    ''' </summary>
    Private Sub _Conjunto(ByRef CadenaEtiqueta As String, Optional ByVal bPreingreso As Boolean = False)
        '
        Dim Conjunto_cls As New LORSANIX.Conjunto_Class
        '
        Conjunto_cls.IDConjunto = IDConjunto
        '
        If Not bPreingreso Then
            ' By default the set is selected by its key.
            Conjunto_cls.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        Else
            ' Pre-receipt mode runs a different query option on the same IDConjunto.
            Conjunto_cls.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaPreingreso)
        End If
        '
        If Not Conjunto_cls.Err Then
            '
            _IDConjunto = Conjunto_cls.IDConjunto
            _IDBodega = Conjunto_cls.IDBodega
            _NombreBodega = Conjunto_cls.NombreBodega
            _IDCompania = Conjunto_cls.IDCompania
            _NombreCompania = Conjunto_cls.NombreCompania
            _IDTipoContenedor = Conjunto_cls.IDTipoContenedor
            _NombreTipoContenedor = Conjunto_cls.NombreTipoContenedor
            _IDContenedor = Conjunto_cls.IDContenedor
            _IDDocumentoIngreso = Conjunto_cls.IDDocumentoIngreso
            _IDDetalleIngreso = Conjunto_cls.IDDetalleIngreso
            _IDEstadoCalidad = Conjunto_cls.IDEstadoCalidad
            _NombreEstadoCalidad = Conjunto_cls.NombreEstadoCalidad
            _IDProducto = Conjunto_cls.IDProducto
            _NombreProducto = Conjunto_cls.NombreProducto
            _IDUnidadMedida = Conjunto_cls.IDUnidadMedida
            _NombreUnidadMedida = Conjunto_cls.NombreUnidadMedida
            _IDUbicacion = Conjunto_cls.IDUbicacion
            _IDDestino = Conjunto_cls.IDDestino
            _NombreDestino = Conjunto_cls.NombreDestino
            _LoteInterno = Conjunto_cls.LoteInterno
            _LoteFabricante = Conjunto_cls.LoteFabricante
            '
            If Common_Class.ObtieneSubProyecto(Conjunto_cls.IDCompania) = "welvotor" Then
                _LoteProveedor = ObtieneLote(Conjunto_cls.LoteProveedor)
            Else
                _LoteProveedor = Conjunto_cls.LoteProveedor
            End If
            '
            _CajaXConjunto = Conjunto_cls.CajaXConjunto
            _UnidadXCaja = Conjunto_cls.UnidadXCaja
            _Cantidad = Conjunto_cls.Cantidad
            _FechaReanalisis = Conjunto_cls.FechaReanalisis
            _FechaCaducidad = Conjunto_cls.FechaCaducidad
            ' Observation, notes, weight, counter and manufacturing date are copied only by this
            ' overload, not by the transactional one below.
            _Observacion = Conjunto_cls.Observacion
            _Nota1 = Conjunto_cls.Nota1
            _Nota2 = Conjunto_cls.Nota2
            _Peso = Conjunto_cls.Peso
            _Contador = Conjunto_cls.Contador
            _FechaFabricacion = Conjunto_cls.FechaFabricacion
            '
            'Este procedimiento llama al proceso de selección del documento padre
            '
            ' Selecciona datos del producto para imprimir
            _DatosDocumentoIngreso()
            '
            If Not Err Then
                ' Product data is loaded only after the parent document loaded without error, and
                ' the label is built only after both succeed.
                _DatosProducto()
                '
                If Not Err Then _NivelImpresion(CadenaEtiqueta)
            End If
        Else
            _Err = Conjunto_cls.Err
            _ErrorStr = Conjunto_cls.ErrorStr
        End If
        '
        Conjunto_cls = Nothing
    End Sub
    ''' <summary>
    ''' Transactional overload that always uses the key query and runs through the current
    ''' transaction's command. It copies fewer fields than the other overload, so observation,
    ''' notes, weight, counter and manufacturing date keep their earlier values. The bTransaccional
    ''' value is never read; passing it only picks this overload.
    ''' </summary>
    Private Sub _Conjunto(ByVal bTransaccional As Boolean, ByRef CadenaEtiqueta As String)
        '
        Dim Conjunto_cls As New LORSANIX.Conjunto_Class
        '
        Conjunto_cls.Comando = TransaccionDB.cmd
        '
        Conjunto_cls.IDConjunto = IDConjunto
        ' Carga los datos de la Etiqueta para imprimir
        '
        Conjunto_cls.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        '
        If Not Conjunto_cls.Err Then
            '
            _IDConjunto = Conjunto_cls.IDConjunto
            _IDBodega = Conjunto_cls.IDBodega
            _NombreBodega = Conjunto_cls.NombreBodega
            _IDCompania = Conjunto_cls.IDCompania
            _NombreCompania = Conjunto_cls.NombreCompania
            _IDTipoContenedor = Conjunto_cls.IDTipoContenedor
            _NombreTipoContenedor = Conjunto_cls.NombreTipoContenedor
            _IDContenedor = Conjunto_cls.IDContenedor
            _IDDocumentoIngreso = Conjunto_cls.IDDocumentoIngreso
            _IDDetalleIngreso = Conjunto_cls.IDDetalleIngreso
            _IDEstadoCalidad = Conjunto_cls.IDEstadoCalidad
            _NombreEstadoCalidad = Conjunto_cls.NombreEstadoCalidad
            _IDProducto = Conjunto_cls.IDProducto
            _NombreProducto = Conjunto_cls.NombreProducto
            _IDUnidadMedida = Conjunto_cls.IDUnidadMedida
            _NombreUnidadMedida = Conjunto_cls.NombreUnidadMedida
            _IDUbicacion = Conjunto_cls.IDUbicacion
            _IDDestino = Conjunto_cls.IDDestino
            _NombreDestino = Conjunto_cls.NombreDestino
            _LoteInterno = Conjunto_cls.LoteInterno
            _LoteFabricante = Conjunto_cls.LoteFabricante
            '
            If Common_Class.ObtieneSubProyecto(Conjunto_cls.IDCompania) = "welvotor" Then
                _LoteProveedor = ObtieneLote(Conjunto_cls.LoteProveedor)
            Else
                _LoteProveedor = Conjunto_cls.LoteProveedor
            End If
            '
            _CajaXConjunto = Conjunto_cls.CajaXConjunto
            _UnidadXCaja = Conjunto_cls.UnidadXCaja
            _Cantidad = Conjunto_cls.Cantidad
            _FechaReanalisis = Conjunto_cls.FechaReanalisis
            _FechaCaducidad = Conjunto_cls.FechaCaducidad
            '
            'Este procedimiento llama al proceso de selección del documento padre
            '
            ' Selecciona datos del producto para imprimir
            _DatosDocumentoIngreso()
            '
            If Not Err Then
                ' The same order applies here: the document first, then the product, then the
                ' label text.
                _DatosProducto()
                '
                If Not Err Then Call _NivelImpresion(CadenaEtiqueta)
            End If
        Else
            _Err = Conjunto_cls.Err
            _ErrorStr = Conjunto_cls.ErrorStr
        End If
        '
        Conjunto_cls = Nothing
    End Sub
    ''' <summary>
    ''' Prints labels for every set of the receiving document that matches the task chosen by
    ''' transaction type, optionally filtered by lstConjuntos, and writes them all to one Ingreso
    ''' file. Each row is copied into the shared fields, the parent document is loaded and the label
    ''' is appended. The loop stops at the first error. An empty result is reported as an error that
    ''' names the document.
    ''' </summary>
    Private Sub _DocumentoIngreso()
        '
        Dim Conjunto_cls As New LORSANIX.Conjunto_Class
        Dim Dataset_ds As DataSet
        Dim Conjuntos_dt As DataTable
        Dim CadenaEtiqueta As String
        ' NumeroConjuntos is the current row index; it goes up once per For Each pass, so
        ' Rows(NumeroConjuntos) is the same row as Conjunto_dr.
        Dim NumeroConjuntos As Integer = 0
        Dim Tarea As Integer
        Dim ListaTarea As String
        '
        Conjunto_cls.IDBodega = IDBodega
        Conjunto_cls.IDDocumentoIngreso = IDDocumentoIngreso
        '
        ' Selecciona la tarea, dependiendo del tipo de transaccion que tenga el
        ' documento. Solo imprime etiquetas por conjuntos de la tarea.
        '
        Select Case IDTipoTransaccion
            ' Transaction type 1 covers two task types, sent as the comma list "1,13"; types 2 and
            ' 3 map to the task with the same number.
            Case 1
                ListaTarea = 1 & "," & 13
            Case 2
                Tarea = 2
            Case 3
                Tarea = 3
            ' Any type not listed leaves Tarea at 0 and ListaTarea empty.
            Case 4
                Tarea = 0
        End Select
        '
        'Para documento de facturas de compra
        If (IDTipoTransaccion = 4) Or (IDTipoTransaccion = 21) Then
            Dataset_ds = Conjunto_cls.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaDocto)
        Else
            ' A single task ID is sent unless a list was built; only type 1 builds one.
            If (ListaTarea = vbNullString) Then
                Conjunto_cls.IDTipoTarea = Tarea
            Else
                Conjunto_cls.ListaTipoTarea = ListaTarea
            End If
            Dataset_ds = Conjunto_cls.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDoctoIngreso)
        End If
        '
        If Not Conjunto_cls.Err Then
            '
            Conjuntos_dt = Dataset_ds.Tables(0)
            If Conjuntos_dt.Rows.Count > 0 Then
                For Each Conjunto_dr As DataRow In Conjuntos_dt.Rows
                    ' Error state is cleared at the start of each row, so any error left by
                    ' earlier calls is discarded before the first set is processed.
                    _Err = False
                    _ErrorStr = vbNullString
                    _IDConjunto = Conjuntos_dt.Rows(NumeroConjuntos)("IDConjunto")
                    _IDBodega = Conjuntos_dt.Rows(NumeroConjuntos)("IDBodega")
                    _NombreBodega = Conjuntos_dt.Rows(NumeroConjuntos)("NombreBodega")
                    _IDCompania = Conjuntos_dt.Rows(NumeroConjuntos)("IDCompania")
                    _NombreCompania = Conjuntos_dt.Rows(NumeroConjuntos)("NombreCompania")
                    _IDTipoContenedor = Conjuntos_dt.Rows(NumeroConjuntos)("IDTipoContenedor")
                    _NombreTipoContenedor = Conjuntos_dt.Rows(NumeroConjuntos)("NombreTipoContenedor")
                    _IDContenedor = Conjuntos_dt.Rows(NumeroConjuntos)("IDContenedor")
                    _IDDocumentoIngreso = Conjuntos_dt.Rows(NumeroConjuntos)("IDDocumentoIngreso")
                    _IDDetalleIngreso = Conjuntos_dt.Rows(NumeroConjuntos)("IDDetalleIngreso")
                    _IDEstadoCalidad = Conjuntos_dt.Rows(NumeroConjuntos)("IDEstadoCalidad")
                    _NombreEstadoCalidad = Conjuntos_dt.Rows(NumeroConjuntos)("NombreEstadoCalidad")
                    _IDProducto = Conjuntos_dt.Rows(NumeroConjuntos)("IDProducto")
                    _NombreProducto = Conjuntos_dt.Rows(NumeroConjuntos)("NombreProducto")
                    ' Nullable columns go through IIf so that DBNull becomes Nothing; IIf
                    ' evaluates both branches, and reading a DBNull column returns DBNull.Value
                    ' without throwing.
                    _IDUnidadMedida = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDUnidadMedida"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("IDUnidadMedida"))
                    _NombreUnidadMedida = Conjuntos_dt.Rows(NumeroConjuntos)("NombreUnidadMedida")
                    _IDUbicacion = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDUbicacion"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("IDUbicacion"))
                    _IDDestino = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDDestino"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("IDDestino"))
                    _NombreDestino = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("NombreDestino"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("NombreDestino"))
                    _LoteInterno = Conjuntos_dt.Rows(NumeroConjuntos)("LoteInterno")
                    _LoteFabricante = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("LoteFabricante"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("LoteFabricante"))
                    _LoteProveedor = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("LoteProveedor"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("LoteProveedor"))
                    _CajaXConjunto = Conjuntos_dt.Rows(NumeroConjuntos)("CajaXConjunto")
                    _UnidadXCaja = Conjuntos_dt.Rows(NumeroConjuntos)("UnidadXCaja")
                    _Cantidad = Conjuntos_dt.Rows(NumeroConjuntos)("Cantidad")
                    _FechaReanalisis = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("FechaReanalisis"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("FechaReanalisis"))
                    _FechaCaducidad = Conjuntos_dt.Rows(NumeroConjuntos)("FechaCaducidad")
                    ' EAN13 is the only barcode loaded on the whole-document path; the detail path
                    ' below also loads DUN14 and UPC128.
                    _EAN13 = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("EAN13"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("EAN13"))
                    '
                    'Este procedimiento llama al proceso de selección del
                    'documento padre
                    '
                    _DatosDocumentoIngreso()
                    '
                    'Aqui el codigo para seleccionar los datos la Entidad
                    ' segun el tipo de ENTIDAD
                    '
                    If Not Err Then
                        ' With no lstConjuntos, every set gets a label. Otherwise only sets whose
                        ' ID appears as a whole entry in the list are printed.
                        If lstConjuntos = Nothing Then
                            ' No filter list means every set returned by the query gets a label.
                            Call _NivelImpresion(CadenaEtiqueta)
                        ElseIf _ConjuntoEnLista() Then
                            Call _NivelImpresion(CadenaEtiqueta)
                        End If
                    End If
                    'Se sale del ciclo al haber algún error
                    If _Err Then Exit For
                    '
                    NumeroConjuntos = NumeroConjuntos + 1
                    '
                Next 'Cargar detalles
                'Imprime las etiquetas seleccionadas
                If Not _Err Then Call _ArchivoEtiqueta(CadenaEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Ingreso, 1)
            Else
                ' An empty result counts as an error, so a document with no matching sets produces
                ' no label file.
                _Err = True
                _ErrorStr = "Falta información en la entidad Conjunto para el IDDocumentoIngreso " & IDDocumentoIngreso
            End If
        Else
            _Err = Conjunto_cls.Err
            _ErrorStr = Conjunto_cls.ErrorStr
        End If
        '
        If Not Dataset_ds Is Nothing Then
            ' The DataSet and table are disposed on every path; the Nothing checks cover a failed
            ' select that left them unset.
            Dataset_ds.Dispose()
            Dataset_ds = Nothing
        End If
        '
        If Not Conjuntos_dt Is Nothing Then
            Conjuntos_dt.Dispose()
            Conjuntos_dt = Nothing
        End If
        '
        Conjunto_cls = Nothing
    End Sub 'DOC
    ''' <summary>
    ''' Works like _DocumentoIngreso but is limited to one detail line and loads extra product
    ''' fields: barcodes, species, variety, caliber, category, origin and the group, family and
    ''' division names. Labels are written in batches: once more than 100 sets have been processed,
    ''' the collected text goes to a numbered file and a new string starts.
    ''' </summary>
    Private Sub _DetalleIngreso()
        '
        Dim Conjunto_cls As New LORSANIX.Conjunto_Class
        Dim Dataset_ds As DataSet
        Dim Conjuntos_dt As DataTable
        Dim CadenaEtiqueta As String
        Dim NumeroConjuntos As Integer = 0
        ' This local counter shadows the class member of the same name inside this method and
        ' counts the sets in the current batch.
        Dim NumeroEtiquetas As Integer = 0
        ' File numbers start at 1 and go up by one for each batch written.
        Dim NumeroArchivo As Integer = 1
        Dim Tarea As Integer
        Dim ListaTarea As String
        '
        Conjunto_cls.IDBodega = IDBodega
        Conjunto_cls.IDDocumentoIngreso = IDDocumentoIngreso
        Conjunto_cls.IDDetalleIngreso = IDDetalleIngreso
        '
        ' Selecciona la tarea, dependiendo del tipo de transaccion que tenga el
        ' documento. Solo imprime etiquetas por conjuntos de la tarea.
        '
        Select Case IDTipoTransaccion
            Case 1
                ListaTarea = 1 & "," & 13
            Case 2
                Tarea = 2
            Case 3
                Tarea = 3
            Case 4
                Tarea = 0
            ' Type 21 is listed here, and types 4 and 21 both take the detail-by-document query
            ' below.
            Case 21
                Tarea = 0
        End Select
        '
        'Para documento de facturas de compra
        If (IDTipoTransaccion = 4) Or (IDTipoTransaccion = 21) Then
            Dataset_ds = Conjunto_cls.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaDetalleDocto)
        Else
            If (ListaTarea = vbNullString) Then
                Conjunto_cls.IDTipoTarea = Tarea
            Else
                Conjunto_cls.ListaTipoTarea = ListaTarea
            End If
            Dataset_ds = Conjunto_cls.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDetIngreso)

        End If
        '
        If Not Conjunto_cls.Err Then
            '
            Conjuntos_dt = Dataset_ds.Tables(0)
            If Conjuntos_dt.Rows.Count > 0 Then
                For Each Conjunto_dr As DataRow In Conjuntos_dt.Rows
                    _Err = False
                    _ErrorStr = vbNullString
                    _IDConjunto = Conjuntos_dt.Rows(NumeroConjuntos)("IDConjunto")
                    _IDBodega = Conjuntos_dt.Rows(NumeroConjuntos)("IDBodega")
                    _NombreBodega = Conjuntos_dt.Rows(NumeroConjuntos)("NombreBodega")
                    _IDCompania = Conjuntos_dt.Rows(NumeroConjuntos)("IDCompania")
                    _NombreCompania = Conjuntos_dt.Rows(NumeroConjuntos)("NombreCompania")
                    _IDTipoContenedor = Conjuntos_dt.Rows(NumeroConjuntos)("IDTipoContenedor")
                    _NombreTipoContenedor = Conjuntos_dt.Rows(NumeroConjuntos)("NombreTipoContenedor")
                    _IDContenedor = Conjuntos_dt.Rows(NumeroConjuntos)("IDContenedor")
                    _IDDocumentoIngreso = Conjuntos_dt.Rows(NumeroConjuntos)("IDDocumentoIngreso")
                    _IDDetalleIngreso = Conjuntos_dt.Rows(NumeroConjuntos)("IDDetalleIngreso")
                    _IDEstadoCalidad = Conjuntos_dt.Rows(NumeroConjuntos)("IDEstadoCalidad")
                    _NombreEstadoCalidad = Conjuntos_dt.Rows(NumeroConjuntos)("NombreEstadoCalidad")
                    _IDProducto = Conjuntos_dt.Rows(NumeroConjuntos)("IDProducto").ToString()
                    _NombreProducto = Conjuntos_dt.Rows(NumeroConjuntos)("NombreProducto")
                    _IDUnidadMedida = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDUnidadMedida"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("IDUnidadMedida"))
                    _NombreUnidadMedida = Conjuntos_dt.Rows(NumeroConjuntos)("NombreUnidadMedida")
                    _IDUbicacion = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDUbicacion"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("IDUbicacion"))
                    _IDDestino = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDDestino"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("IDDestino"))
                    _NombreDestino = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("NombreDestino"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("NombreDestino"))
                    _LoteInterno = Conjuntos_dt.Rows(NumeroConjuntos)("LoteInterno")
                    _LoteFabricante = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("LoteFabricante"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("LoteFabricante"))
                    _LoteProveedor = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("LoteProveedor"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("LoteProveedor"))
                    '
                    If (_LoteProveedor <> Nothing) AndAlso (Common_Class.ObtieneSubProyecto(_IDCompania) = "welvotor") Then
                        _LoteProveedor = ObtieneLote(_LoteProveedor)
                    End If
                    _CajaXConjunto = Conjuntos_dt.Rows(NumeroConjuntos)("CajaXConjunto")
                    _UnidadXCaja = Conjuntos_dt.Rows(NumeroConjuntos)("UnidadXCaja")
                    _Cantidad = Conjuntos_dt.Rows(NumeroConjuntos)("Cantidad")
                    _FechaReanalisis = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("FechaReanalisis"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("FechaReanalisis"))
                    _FechaCaducidad = Conjuntos_dt.Rows(NumeroConjuntos)("FechaCaducidad")
                    _EAN13 = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("EAN13"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("EAN13"))
                    _DUN14 = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("DUN14"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("DUN14"))
                    _UPC128 = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("UPC128"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("UPC128"))
                    _Especie = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("Especie"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("Especie"))
                    _Variedad = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("Variedad"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("Variedad"))
                    _Calibre = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("Calibre"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("Calibre"))
                    _Categoria = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("Categoria"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("Categoria").ToString())
                    _Origen = IIf(Conjuntos_dt.Rows(NumeroConjuntos).IsNull("Origen"), Nothing, Conjuntos_dt.Rows(NumeroConjuntos)("Origen"))

                    ' Group, family and division names are looked up by numeric ID; when the ID is
                    ' null the field keeps whatever value it already held.
                    If Not Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDGrupoProducto") Then
                        _NombreGrupoProducto = EntidadABC_Class.readIndex(CInt(Conjuntos_dt.Rows(NumeroConjuntos)("IDGrupoProducto")), EntidadABC_Class.Entidad.GrupoProducto)
                    End If
                    If Not Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDFamiliaProducto") Then
                        _NombreFamiliaProducto = EntidadABC_Class.readIndex(CInt(Conjuntos_dt.Rows(NumeroConjuntos)("IDFamiliaProducto")), EntidadABC_Class.Entidad.FamiliaProducto)
                    End If
                    If Not Conjuntos_dt.Rows(NumeroConjuntos).IsNull("IDDivisionProducto") Then
                        _NombreDivisionProducto = EntidadABC_Class.readIndex(CInt(Conjuntos_dt.Rows(NumeroConjuntos)("IDDivisionProducto")), EntidadABC_Class.Entidad.DivisionProducto)
                    End If
                    '
                    'Este procedimiento llama al proceso de selección del documento padre
                    '
                    _DatosDocumentoIngreso()
                    '
                    'Aqui el codigo para seleccionar los datos la Entidad segun el tipo de ENTIDAD
                    '
                    If Not Err Then
                        ' The same filter applies as for the whole document: an empty lstConjuntos
                        ' prints every set, otherwise only sets whose ID appears as a whole entry in the list.
                        If lstConjuntos = Nothing Then
                            Call _NivelImpresion(CadenaEtiqueta)
                        ElseIf _ConjuntoEnLista() Then
                            Call _NivelImpresion(CadenaEtiqueta)
                        End If
                    End If
                    'Se sale del ciclo al haber algún error
                    If _Err Then Exit For
                    '
                    NumeroEtiquetas = NumeroEtiquetas + 1
                    ' The counter includes sets that lstConjuntos filtered out. Worked example:
                    ' with 250 sets, the counter reaches 101 on set 101, so file 1 holds 101 sets
                    ' and the counter resets. File 2 gets sets 102 to 202, and file 3 gets the
                    ' remaining 48 after the loop.
                    If NumeroEtiquetas > 100 Then
                        If Not _Err Then _ArchivoEtiqueta(CadenaEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Ingreso, NumeroArchivo)
                        NumeroEtiquetas = 0
                        ' Clearing the string makes the next numbered file start empty.
                        CadenaEtiqueta = Nothing
                        NumeroArchivo = NumeroArchivo + 1
                    End If
                    NumeroConjuntos = NumeroConjuntos + 1
                    '
                Next 'Cargar detalles
                'Imprime las etiquetas seleccionadas
                If NumeroEtiquetas > 0 Then
                    If Not _Err Then _ArchivoEtiqueta(CadenaEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Ingreso, NumeroArchivo)
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Conjunto para el IDDocumentoIngreso " & IDDocumentoIngreso & " IDDetalleIngreso " & IDDetalleIngreso.ToString()
            End If
        Else
            _Err = Conjunto_cls.Err
            _ErrorStr = Conjunto_cls.ErrorStr
        End If
        '
        If Not Dataset_ds Is Nothing Then
            Dataset_ds.Dispose()
            Dataset_ds = Nothing
        End If
        '
        If Not Conjuntos_dt Is Nothing Then
            Conjuntos_dt.Dispose()
            Conjuntos_dt = Nothing
        End If
        '
        Conjunto_cls = Nothing
    End Sub 'DET
    ''' <summary>
    ''' Finds the label layout for the current warehouse, company, receipt type and product, stores
    ''' its IDEtiqueta and loads it through _DatosEtiqueta; on failure the helper's error is copied
    ''' instead.
    ''' </summary>
    Private Sub _ConfiguracionIngreso()
        '
        Dim ConfiguracionIngreso_cls As New LORSANIX.ConfiguracionIngreso_Class
        '
        ConfiguracionIngreso_cls.IDBodega = IDBodega
        ConfiguracionIngreso_cls.IDCompania = IDCompania
        ConfiguracionIngreso_cls.IDTipoIngreso = IDTipoIngreso
        ConfiguracionIngreso_cls.IDProducto = IDProducto
        ConfiguracionIngreso_cls.SeleccionaProceso()
        '
        If Not ConfiguracionIngreso_cls.Err Then
            '
            _IDEtiqueta = ConfiguracionIngreso_cls.IDEtiqueta
            '
            _DatosEtiqueta()
        Else
            _Err = ConfiguracionIngreso_cls.Err
            _ErrorStr = ConfiguracionIngreso_cls.ErrorStr
        End If
        '
        ConfiguracionIngreso_cls = Nothing
    End Sub 'Configuracion
    ''' <summary>
    ''' Appends package label detail and writes it as one Empaque file, unless an error is set by
    ''' then.
    ''' </summary>
    Private Sub _Empaque()
        '
        Dim Empaque_cls As New LORSANIX.Empaque_Class
        Dim CadenaEtiqueta As String
        '
        'Prepara la información para imprimirla
        '
        If Not Empaque_cls.Err Then
            '
            'Genera y escribe las etiquetas
            '
            _DetalleEtiqueta(CadenaEtiqueta)
            '
        Else
            _Err = Empaque_cls.Err
            _ErrorStr = Empaque_cls.ErrorStr
        End If
        '
        If Not _Err Then _ArchivoEtiqueta(CadenaEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Empaque, 1)
        '
        Empaque_cls = Nothing
    End Sub 'EMP
    ''' <summary>
    ''' Loads the package label layout through _DatosEtiqueta unless the helper reports an error, in
    ''' which case its error is copied.
    ''' </summary>
    Private Sub _ConfiguracionEmpaque()
        '
        Dim ConfiguracionEmpaque_cls As New LORSANIX.ConfiguracionEmpaque_Class
        '
        'Prepara la información para imprimirla
        '
        If Not ConfiguracionEmpaque_cls.Err Then
            '
            'Genera y escribe las etiquetas
            '
            _DatosEtiqueta()
            '
        Else
            _Err = ConfiguracionEmpaque_cls.Err
            _ErrorStr = ConfiguracionEmpaque_cls.ErrorStr
        End If
        '
        ConfiguracionEmpaque_cls = Nothing
    End Sub 'Configuracion
    ''' <summary>
    ''' Returns True when the current IDConjunto appears in lstConjuntos with no letter or digit
    ''' right before or after it. Example: with lstConjuntos "12,130", ID 13 does not match because
    ''' the "13" inside "130" is followed by 0, while ID 12 matches. Regex.Escape makes any regex
    ''' special characters in the ID match literally.
    ''' </summary>
    Private Function _ConjuntoEnLista() As Boolean
        '
        ' Indica si el IDConjunto actual aparece como entrada completa en lstConjuntos
        '
        Return System.Text.RegularExpressions.Regex.IsMatch(lstConjuntos, "(?<![0-9A-Za-z])" & System.Text.RegularExpressions.Regex.Escape(CStr(_IDConjunto)) & "(?![0-9A-Za-z])")
    End Function
#End Region 'Métodos
End Class
