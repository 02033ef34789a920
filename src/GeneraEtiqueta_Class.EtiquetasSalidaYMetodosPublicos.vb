' Builds warehouse label content and label print files. Most paths start by resolving warehouse
' and company names or reading a configuration record that picks the label (_IDEtiqueta) before
' _DatosEtiqueta loads it. Several paths then take sequence numbers, fill the label text through
' _DetalleEtiqueta and store a packing or master-label record for each number; some finish by
' passing the text to _ArchivoEtiqueta. Each public method clears _Err and _ErrorStr, checks its
' arguments and copies them into the shared fields, then runs a configuration step followed by a
' generation step. The text and file extension go back to the caller through ByRef arguments.
' Every step reports failure through _Err and _ErrorStr, and each later step runs only while no
' error is set.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

#Region "Variables Privadas"
#End Region

#Region "Metodos Propios de la clase"

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETAS PARA SALIDAS"

#Region "ETIQUETA SALIDA RETAIL"

    ''' <summary>
    ''' Prints one outbound retail label. It fills _NombreBodega and _NombreCompania from their
    ''' records, builds the label text at the print level chosen by _NivelImpresion and writes a
    ''' single file of type Salida. It reads _IDBodega and _IDCompania as they stand, so the caller
    ''' must set them first.
    ''' </summary>
    Private Sub _EtiquetaSalidaRetail()
        Dim loBodega As New Bodega_Class
        Dim loCompania As New Compania_Class
        Dim lsCadenaEtiqueta As String

        ' Recupera la bodega
        loBodega.IDBodega = _IDBodega
        ' The company lookup is nested inside the warehouse branch, so a failed warehouse lookup
        ' leaves the company name untouched and reports only the warehouse error.
        loBodega.SeleccionaProceso()
        If Not loBodega.Err Then
            _NombreBodega = loBodega.Nombre

            ' Recupera la compañia que este seleccionada
            loCompania.IDCompania = _IDCompania
            ' This reads _IDCompania as it stands. Nothing in this method sets it.
            loCompania.SeleccionaProceso()
            If Not loCompania.Err Then
                _NombreCompania = loCompania.Nombre

                ' Genera codigo impresion
                ' Trae nivel para imprimir si es SD,HD o FULL HD
                _NivelImpresion(lsCadenaEtiqueta)

                ' _NivelImpresion fills lsCadenaEtiqueta and reports through _Err. The file is
                ' written only when that step left no error, so a failed print level produces no
                ' file.
                If Not _Err Then
                    ' Genera archivo de impresion
                    _ArchivoEtiqueta(lsCadenaEtiqueta, TipoEtiqueta.Salida, 1)
                End If
            Else
                ' The lookup object's error flag and message are copied into this object's shared
                ' error fields, so callers read every failure from the same place whichever lookup
                ' failed.
                _Err = loCompania.Err
                _ErrorStr = loCompania.ErrorStr
            End If
        Else
            _Err = loBodega.Err
            _ErrorStr = loBodega.ErrorStr
        End If

        ' This only drops the local references. No state of this object depends on them once the
        ' names have been copied.
        loCompania = Nothing
        loBodega = Nothing
    End Sub

#End Region

#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETAS PARA CONFIGURACION SURTIDO"
    ''' <summary>
    ''' Picks the label for an outbound type from the configuration keyed by warehouse, company and
    ''' IDTipoSalida, then loads that label through _DatosEtiqueta. On a lookup failure _IDEtiqueta
    ''' keeps its previous value and _DatosEtiqueta is not called.
    ''' </summary>
    Private Sub _ConfiguracionSurtido()
        Dim loConfiguracionSurtido As New ConfiguracionSurtido_Class

        loConfiguracionSurtido.IDBodega = IDBodega
        loConfiguracionSurtido.IDCompania = IDCompania
        loConfiguracionSurtido.IDTipoSalida = IDTipoSalida
        ' It reads the public IDBodega, IDCompania and IDTipoSalida members, not the underscore
        ' fields. The values must be in place before this runs.
        loConfiguracionSurtido.SeleccionaProceso()
        If Not loConfiguracionSurtido.Err Then
            ' _IDEtiqueta must hold the configured label before _DatosEtiqueta runs, because that
            ' call loads the label's data from this field.
            _IDEtiqueta = loConfiguracionSurtido.IDEtiqueta
            _DatosEtiqueta()
        Else
            _Err = loConfiguracionSurtido.Err
            _ErrorStr = loConfiguracionSurtido.ErrorStr
        End If

        loConfiguracionSurtido = Nothing
    End Sub
#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETA PARA CARGA CAMION SIN SECUENCIA"

#Region "CAMBIO, 09-DICIEMBRE-2011, SE AGREGA LA GENERA ETIQUETA PARA LA CARGA DE CAMION SIN SECUENCIA"
    ''' <summary>
    ''' Fills the caller's string with truck-load label detail. It takes no sequence number, adds no
    ''' master-label record and writes no file, so the caller decides what to do with
    ''' CadenaEtiqueta.
    ''' </summary>
    Private Sub _CargaCamionSinSecuencia(ByRef CadenaEtiqueta As String)

        ' The names come from the static readIndex lookups rather than SeleccionaProceso. Neither
        ' lookup here touches _Err, so a missing name is not reported as an error by this method.
        _NombreBodega = Bodega_Class.readIndex(IDBodega)
        _NombreCompania = Compania_Class.readIndex(IDCompania)
        ' CadenaEtiqueta is passed straight through ByRef, so whatever _DetalleEtiqueta leaves in
        ' it is what the caller receives.
        _DetalleEtiqueta(CadenaEtiqueta)

    End Sub
#End Region

#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETA PARA EMPAQUE"
    ''' <summary>
    ''' Takes NumeroEtiquetas packing numbers, builds label detail for each, stores each as a
    ''' packing record for the warehouse, and finally writes one print file of type Empaque. The
    ''' local variable that shares the method's name is the record object, not a recursive call.
    ''' </summary>
    Private Sub _EtiquetaEmpaque()
        Dim loSecuencia As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEmpaque)
        Dim lsCadenaEtiqueta As String = ""
        Dim _EtiquetaEmpaque As New EtiquetaEmpaque_Class

        ' Recupera la bodega y la compania que este seleccionada
        _NombreBodega = Bodega_Class.readIndex(IDBodega)
        ' Names are resolved once, before the loop, so every label in the batch shows the same
        ' warehouse and company.
        _NombreCompania = Compania_Class.readIndex(IDCompania)

        loSecuencia.IDBodega = IDBodega
        ' When NumeroEtiquetas is 0 or negative the body never runs: no numbers are taken and no
        ' records are added. The file is still written with an empty string unless _Err was
        ' already set before the call.
        For _iNum As Integer = 1 To NumeroEtiquetas
            ' Recupera la secuencia 
            _EtiquetaMaestra = loSecuencia.GeneraSecuencia()
            If Not loSecuencia.Err Then
                ' The same lsCadenaEtiqueta is passed on every pass and the file is written once
                ' after the loop. Whatever the passes leave in it is what gets printed. If this
                ' step sets _Err, that pass adds no record, but the loop still moves on to the
                ' next number.
                _DetalleEtiqueta(lsCadenaEtiqueta)
                If Not _Err Then
                    _EtiquetaEmpaque.EtiquetaEmpaque = _EtiquetaMaestra
                    _EtiquetaEmpaque.IDBodega = IDBodega
                    ' FolioEmpaque is overwritten on each pass. After a batch of three it holds
                    ' the third number taken, or the last one reached if the loop exits early.
                    FolioEmpaque = _EtiquetaMaestra
                    _EtiquetaEmpaque.Agrega()

                    If Not _EtiquetaEmpaque.Err Then
                    Else
                        _Err = _EtiquetaEmpaque.Err
                        _ErrorStr = _EtiquetaEmpaque.ErrorStr
                        Exit For
                    End If
                End If
            Else
                _Err = loSecuencia.Err
                _ErrorStr = loSecuencia.ErrorStr
                Exit For
            End If
        Next
        ' A single file holds the whole batch. Any failure inside the loop that set _Err skips
        ' printing entirely, even for numbers already stored.
        If Not _Err Then
            ' Genera archivo de impresion
            _ArchivoEtiqueta(lsCadenaEtiqueta, TipoEtiqueta.Empaque, 1)
        End If
        loSecuencia = Nothing
        _EtiquetaEmpaque = Nothing
    End Sub
#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETA PARA EMPAQUE NO IMPRESION"
    ''' <summary>
    ''' Does the same work as _EtiquetaEmpaque without writing a print file. Numbers are taken
    ''' inside a database transaction from TipoTransaccionDB: each successful number is committed,
    ''' and a failed number is rolled back.
    ''' </summary>
    Private Sub _EtiquetaEmpaqueNoImpresion()
        Dim loSecuencia As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEmpaque)
        Dim lsCadenaEtiqueta As String = ""
        Dim _EtiquetaEmpaque As New EtiquetaEmpaque_Class
        ' Trans is late-bound as Object, so Cmd, Commit and Rollback are resolved at run time. A
        ' member the returned object lacks raises an exception instead of setting _Err.
        Dim Trans As Object = TipoTransaccionDB("strConnSQL")


        ' Giving the sequence object the transaction's command makes GeneraSecuencia run inside
        ' that transaction, which is why Commit and Rollback below apply to the number just taken.
        loSecuencia.Comando = Trans.Cmd
        ' Recupera la bodega y la compania que este seleccionada
        _NombreBodega = Bodega_Class.readIndex(IDBodega)
        _NombreCompania = Compania_Class.readIndex(IDCompania)

        loSecuencia.IDBodega = IDBodega
        ' Each pass commits its number before the packing record is added. A later failure in
        ' _DetalleEtiqueta or Agrega therefore does not give back a number that has already been
        ' committed.
        For _iNum As Integer = 1 To NumeroEtiquetas
            ' Recupera la secuencia 
            _EtiquetaMaestra = loSecuencia.GeneraSecuencia()
            If Not loSecuencia.Err Then
                ' The number is committed as soon as it is generated. It stays committed even if
                ' building the label or adding the record fails later in this pass.
                Trans.Commit()
                _DetalleEtiqueta(lsCadenaEtiqueta)
                If Not _Err Then
                    _EtiquetaEmpaque.EtiquetaEmpaque = _EtiquetaMaestra
                    _EtiquetaEmpaque.IDBodega = IDBodega
                    FolioEmpaque = _EtiquetaMaestra
                    _EtiquetaEmpaque.Agrega()

                    If Not _EtiquetaEmpaque.Err Then
                    Else
                        _Err = _EtiquetaEmpaque.Err
                        _ErrorStr = _EtiquetaEmpaque.ErrorStr
                        Exit For
                    End If
                Else
                    ' Unlike _EtiquetaEmpaque, a _DetalleEtiqueta error here stops the batch at
                    ' once instead of continuing with the next number.
                    Exit For
                End If
            Else
                ' Rollback is reached only when GeneraSecuencia reports an error, and the loop
                ' exits right after it, so no further numbers are taken on this transaction.
                Trans.Rollback()
                _Err = loSecuencia.Err
                _ErrorStr = loSecuencia.ErrorStr
                Exit For
            End If
        Next
        ' No _ArchivoEtiqueta call follows. The caller receives only the stored records and
        ' FolioEmpaque, not a print file.
        loSecuencia = Nothing
        _EtiquetaEmpaque = Nothing
    End Sub

    ''' <summary>
    ''' Runs the same steps as _EtiquetaEmpaqueNoImpresion but also returns the outcome as a
    ''' Boolean.
    ''' </summary>
    Private Function _EtiquetaEmpaqueNoImpresionmgh() As Boolean
        ' True means success here. The flag starts True and turns False only when taking a number,
        ' building the label detail in _DetalleEtiqueta or adding the packing record fails.
        Dim lbError As Boolean = True
        Dim loSecuencia As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEmpaque)
        Dim lsCadenaEtiqueta As String = ""
        Dim _EtiquetaEmpaque As New EtiquetaEmpaque_Class
        Dim Trans As Object = TipoTransaccionDB("strConnSQL")

        loSecuencia.Comando = Trans.Cmd
        ' Recupera la bodega y la compania que este seleccionada
        _NombreBodega = Bodega_Class.readIndex(IDBodega)
        _NombreCompania = Compania_Class.readIndex(IDCompania)

        loSecuencia.IDBodega = IDBodega
        For _iNum As Integer = 1 To NumeroEtiquetas
            ' Recupera la secuencia 
            _EtiquetaMaestra = loSecuencia.GeneraSecuencia()
            If Not loSecuencia.Err Then
                ' Each number is committed as soon as it is taken, the same as in the Sub version,
                ' so a failure later in this pass still leaves that number committed.
                Trans.Commit()
                _DetalleEtiqueta(lsCadenaEtiqueta)
                If Not _Err Then
                    _EtiquetaEmpaque.EtiquetaEmpaque = _EtiquetaMaestra
                    _EtiquetaEmpaque.IDBodega = IDBodega
                    FolioEmpaque = _EtiquetaMaestra
                    _EtiquetaEmpaque.Agrega()

                    If Not _EtiquetaEmpaque.Err Then
                    Else
                        lbError = False
                        _Err = _EtiquetaEmpaque.Err
                        _ErrorStr = _EtiquetaEmpaque.ErrorStr
                        Exit For
                    End If
                Else
                    lbError = False
                    Exit For
                End If
            Else
                lbError = False
                Trans.Rollback()
                _Err = loSecuencia.Err
                _ErrorStr = loSecuencia.ErrorStr
                Exit For
            End If
        Next
        loSecuencia = Nothing
        _EtiquetaEmpaque = Nothing
        ' With NumeroEtiquetas of 0 the loop is skipped and True is returned even though no number
        ' was taken.
        Return lbError
    End Function
#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETA PARA CARGA CAMION"
    ''' <summary>
    ''' Takes NumeroEtiquetas master-label numbers for truck loading, builds detail for each, stores
    ''' each number with IDTipoEtiquetaMaestra for the warehouse, and then writes one CargaCamion
    ''' print file.
    ''' </summary>
    Private Sub _CargaCamion()
        Dim loSecuencia As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)
        Dim lsCadenaEtiqueta As String
        Dim loEtiquetaMaestra As New EtiquetaMaestra_Class

        ' Recupera la bodega y la compania que este seleccionada
        _NombreBodega = Bodega_Class.readIndex(IDBodega)
        _NombreCompania = Compania_Class.readIndex(IDCompania)

        loSecuencia.IDBodega = IDBodega
        For _iNum As Integer = 1 To NumeroEtiquetas
            ' Recupera la secuencia 
            _IDConjunto = loSecuencia.GeneraSecuencia()
            ' The new number is stored in _IDConjunto rather than _EtiquetaMaestra. That field is
            ' what _DetalleEtiqueta sees as the current set for this label.
            If Not loSecuencia.Err Then
                _DetalleEtiqueta(lsCadenaEtiqueta)

                If Not _Err Then
                    ' Graba la etiqueta en el objeto
                    loEtiquetaMaestra.EtiquetaMaestra = _IDConjunto
                    loEtiquetaMaestra.IDBodega = IDBodega
                    ' Every record in the batch gets the same IDTipoEtiquetaMaestra, read from the
                    ' public member when each record is added.
                    loEtiquetaMaestra.IDTipoEtiquetaMaestra = IDTipoEtiquetaMaestra
                    loEtiquetaMaestra.Agrega()

                    If Not loEtiquetaMaestra.Err Then
                    Else
                        _Err = loEtiquetaMaestra.Err
                        _ErrorStr = loEtiquetaMaestra.ErrorStr
                        Exit For
                    End If
                End If
            Else
                _Err = loSecuencia.Err
                _ErrorStr = loSecuencia.ErrorStr
                Exit For
            End If
        Next

        ' As in the packing path, all labels go into one file. Any error that set _Err, including
        ' one from a number already stored, suppresses the file.
        If Not _Err Then
            ' Genera archivo de impresion
            _ArchivoEtiqueta(lsCadenaEtiqueta, TipoEtiqueta.CargaCamion, 1)
        End If

        loSecuencia = Nothing
        loEtiquetaMaestra = Nothing
    End Sub
#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETA PARA CONFIGURACION BODEGA SURTIDO"
    ''' <summary>
    ''' Picks the truck-load label configured for the warehouse and loads it through _DatosEtiqueta.
    ''' This is the configuration step that pairs with the truck-load label methods.
    ''' </summary>
    Private Sub _ConfiguracionBodega()
        Dim loConfiguracionBodega As New ConfiguracionBodega_Class

        loConfiguracionBodega.IDBodega = IDBodega
        loConfiguracionBodega.SeleccionaProceso()
        If Not loConfiguracionBodega.Err Then
            ' CInt converts whatever type IDEtiquetaCargaCamion has. A value that cannot convert,
            ' such as an empty or non-numeric one, throws instead of setting _Err, and a
            ' fractional value is rounded to the nearest even integer.
            _IDEtiqueta = CInt(loConfiguracionBodega.IDEtiquetaCargaCamion)
            _DatosEtiqueta()
        Else
            _Err = loConfiguracionBodega.Err
            _ErrorStr = loConfiguracionBodega.ErrorStr
        End If

        loConfiguracionBodega = Nothing
    End Sub
#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************


    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
#Region "ETIQUETA PARA CONFIGURACION BODEGA Y COMPANIA"
    ''' <summary>
    ''' Picks the packing label for the warehouse and company pair and loads it. When _Reimpresion
    ''' is True the reprint label is used instead, so the same configuration row serves both first
    ''' prints and reprints.
    ''' </summary>
    Private Sub _ConfiguracionBodegaCompania(Optional ByVal _Reimpresion As Boolean = False)
        Dim loConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        loConfiguracionBodegaCompania.IDBodega = IDBodega
        loConfiguracionBodegaCompania.IDCompania = IDCompania
        loConfiguracionBodegaCompania.SeleccionaProceso()
        If Not loConfiguracionBodegaCompania.Err Then
            ' Only the choice of label changes with _Reimpresion. The lookup key and the following
            ' _DatosEtiqueta call are the same in both cases.
            If Not _Reimpresion Then
                _IDEtiqueta = loConfiguracionBodegaCompania.IDEtiquetaEmpaque
            Else
                _IDEtiqueta = loConfiguracionBodegaCompania.IDEtiquetaEmpaqueReimpresion
            End If
            _DatosEtiqueta()
        Else
            _Err = loConfiguracionBodegaCompania.Err
            _ErrorStr = loConfiguracionBodegaCompania.ErrorStr
        End If

        loConfiguracionBodegaCompania = Nothing
    End Sub
#End Region
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

#End Region

#Region "Metodos Publicos"
    ''' <summary>
    ''' Builds a location label. It validates five ids, stores them, loads the location label
    ''' configuration, then generates the text into sCadenaEtiqueta and sets sExtension. Neither
    ''' ByRef argument is touched when any step fails.
    ''' </summary>
    Public Sub Ubicacion(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal lIDUbicacion As Long, ByVal iIDUsoUbicacion As Integer, ByVal iIDTipoUbicacion As Integer, ByRef sCadenaEtiqueta As String, ByRef sExtension As String)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 5

        ' The checks do not stop at the first problem. Each failing check overwrites _ErrorStr, so
        ' the last failure wins: with both IDBodega and IDTipoUbicacion at 0 the message names
        ' IDTipoUbicacion.
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If lIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If iIDUsoUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUsoUbicacion"
        End If
        If iIDTipoUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoUbicacion"
        End If

        ' Fields are assigned only after every check passes. A rejected call leaves the previous
        ' ids in place.
        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDUbicacion = lIDUbicacion
            _IDUsoUbicacion = iIDUsoUbicacion
            _IDTipoUbicacion = iIDTipoUbicacion

            ' Configuration must run before generation because _Ubicacion depends on what
            ' _ConfiguracionUbicacion loads. The error checks that follow read Err rather than
            ' _Err.
            _ConfiguracionUbicacion()

            If Not Err Then
                _Ubicacion(sCadenaEtiqueta)

                ' sExtension is set only after the text is generated, so a caller that sees an
                ' extension also has the label text.
                If Not Err Then
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub
#Region "metodos para generar productos para imprimir"

    ''' <summary>
    ''' Builds a product label with an optional label count, default 1. The count is stored in
    ''' _NumeroDeEtiquetas before _ConfiguracionProducto and _Producto run.
    ''' </summary>
    Public Sub Producto(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDProducto As String, ByRef sCadenaEtiqueta As String, ByRef sExtension As String, Optional ByVal _NumEtiquetas As Integer = 1)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 6

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        ' In Visual Basic, comparing a String with Nothing using = treats Nothing as an empty
        ' string. Both a Nothing and an empty product id are rejected here.
        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDProducto = sIDProducto
            ' This field is set only by this overload. The overload that takes weight and detail
            ' leaves it at whatever value a previous call stored.
            _NumeroDeEtiquetas = _NumEtiquetas

            _ConfiguracionProducto()

            If Not Err Then
                _Producto(sCadenaEtiqueta)

                If Not Err Then
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a product label for an intake line with a weight. It stores iDetalle and dIDPeso,
    ''' uses _ConfiguracionProductoIngreso instead of _ConfiguracionProducto, and ends in the same
    ''' _Producto step. The overloads are told apart by their parameter lists.
    ''' </summary>
    Public Sub Producto(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDProducto As String, ByRef sCadenaEtiqueta As String, ByVal iDetalle As Integer, ByVal dIDPeso As Double, ByRef sExtension As String)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 6

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDProducto = sIDProducto
            ' _Detalle and _PesoP are not checked for zero. A weight of 0.0 is stored as given.
            _Detalle = iDetalle
            _PesoP = dIDPeso

            ' The choice of label comes from the intake configuration here. The shared _Producto
            ' step then builds the text from whatever that configuration loaded.
            _ConfiguracionProductoIngreso()

            If Not Err Then
                _Producto(sCadenaEtiqueta)
                If Not Err Then
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Runs the initial-inventory labelling. It needs all five arguments to be non-zero or
    ''' non-empty, loads the inventory configuration and then calls _InventarioInicial. No text or
    ''' extension goes back to the caller, so any output comes from that step's own side effects.
    ''' </summary>
    Public Sub InventarioInicial(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoInventario As Integer, ByVal sIDUsuario As String, ByVal lNumeroEtiquetas As Long)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 1

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If iIDTipoInventario = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoInventario"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        ' A negative count passes this check, because only exactly zero is rejected.
        If lNumeroEtiquetas = 0 Then
            _Err = True
            _ErrorStr = "Falta el NumeroEtiquetas"
        End If

        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDTipoInventario = iIDTipoInventario
            _IDUsuario = sIDUsuario
            ' The count is stored in _NumeroEtiquetas. The Producto overload uses the different
            ' field _NumeroDeEtiquetas, and the private loops in this class read NumeroEtiquetas.
            _NumeroEtiquetas = lNumeroEtiquetas

            ' Generation runs only when configuration reports no error, so a missing inventory
            ' configuration stops before any label is produced.
            _ConfiguracionInventario()

            If Not Err Then

                ' Genera el inventario
                _InventarioInicial()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same validate, store and configure sequence as Contenedor, but without a container
    ''' id, and hands off to _ControlaContenedor. It returns no label text or extension.
    ''' </summary>
    Public Sub InventarioContenedor(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoContenedor As Integer, ByVal sIDUsuario As String, ByVal lNumeroEtiquetas As Long)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 7

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoContenedor"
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
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDTipoContenedor = iIDTipoContenedor
            _IDUsuario = sIDUsuario
            _NumeroEtiquetas = lNumeroEtiquetas

            ' Both container entry points share this configuration step. They differ only in the
            ' step that follows it.
            _ConfiguracionContenedor()

            If Not Err Then

                ' Genera el inventario
                _ControlaContenedor()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the label for one given container. It adds a container id check, shares
    ''' _ConfiguracionContenedor with InventarioContenedor, and returns the text and extension from
    ''' _Contenedor.
    ''' </summary>
    Public Sub Contenedor(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoContenedor As Integer, ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByVal lNumeroEtiquetas As Long, ByRef sCadenaEtiqueta As String, ByRef sExtension As String)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 7

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoContenedor"
        End If
        If sIDContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDContenedor"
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
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDTipoContenedor = iIDTipoContenedor
            _IDContenedor = sIDContenedor
            _IDUsuario = sIDUsuario
            _NumeroEtiquetas = lNumeroEtiquetas

            ' _IDContenedor is assigned before configuration, so both the configuration and
            ' generation steps can see the container being labelled.
            _ConfiguracionContenedor()

            If Not Err Then
                _Contenedor(sCadenaEtiqueta)

                If Not Err Then
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the label for an intake set. bPreingreso is stored in _Preingreso and also passed
    ''' straight to _Conjunto, so the pre-intake flag reaches generation by both routes.
    ''' </summary>
    Public Sub Conjunto(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoIngreso As Integer, ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDNivelImpresionEtiqueta As Integer, ByRef sCadenaEtiqueta As String, ByRef sExtension As String, Optional ByVal bPreingreso As Boolean = False)
        _Err = False
        _ErrorStr = Nothing
        ' _TipoDatos is 2 when bPreingreso is True and 8 otherwise. It is set before the checks,
        ' so it changes even when validation fails.
        _TipoDatos = If(bPreingreso, 2, 8)

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If iIDTipoIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDTipoIngreso = iIDTipoIngreso
            _IDConjunto = sIDConjunto
            _IDUsuario = sIDUsuario
            _Preingreso = bPreingreso
            _IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta

            ' This is the same intake configuration used by DocumentoIngreso and DetalleIngreso,
            ' selected through the ids stored just above.
            _ConfiguracionIngreso()

            If Not Err Then
                ' This overload takes the text first and the flag second. ControlCalidad and
                ' DivisionConjunto call a form that takes the flag first.
                _Conjunto(sCadenaEtiqueta, bPreingreso)

                If Not Err Then
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates labels for a whole intake document. It validates seven arguments, loads the intake
    ''' configuration and calls _DocumentoIngreso. No text is returned, so output depends on that
    ''' step.
    ''' </summary>
    Public Sub DocumentoIngreso(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoIngreso As Integer, ByVal sIDDocumentoIngreso As String, ByVal sIDUsuario As String, ByVal iIDTipoTransaccion As Integer, ByVal iIDNivelImpresionEtiqueta As Integer)
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 8

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If iIDTipoIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoTransaccion = 0 Then
            _Err = True
            _ErrorStr = "Falta el iIDTipoTransaccion"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDTipoIngreso = iIDTipoIngreso
            _IDDocumentoIngreso = sIDDocumentoIngreso
            _IDUsuario = sIDUsuario
            _IDTipoTransaccion = iIDTipoTransaccion
            _IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            ' Configuration runs after every id is stored, including the transaction type and
            ' print level, so it sees the full request.
            _ConfiguracionIngreso()

            If Not Err Then
                ' _DetalleIngreso in the next method is the single-line counterpart of this step.
                _DocumentoIngreso()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates labels for one line of an intake document. iIDImpresora is optional and defaults
    ''' to Nothing, in which case Nothing is written to IDImpresora.
    ''' </summary>
    Public Sub DetalleIngreso(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoIngreso As Integer, ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As Integer, ByVal sIDUsuario As String, ByVal iIDTipoTransaccion As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal iIDImpresora As String = Nothing)

        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 8

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If iIDTipoIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoTransaccion = 0 Then
            _Err = True
            _ErrorStr = "Falta el iIDTipoTransaccion"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDTipoIngreso = iIDTipoIngreso
            _IDDocumentoIngreso = sIDDocumentoIngreso
            _IDDetalleIngreso = iIDDetalleIngreso
            _IDUsuario = sIDUsuario
            _IDTipoTransaccion = iIDTipoTransaccion
            _IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            ' IDImpresora is a member without the underscore, and it is assigned on every
            ' successful call. An omitted printer overwrites an earlier choice with Nothing.
            IDImpresora = iIDImpresora
            _ConfiguracionIngreso()

            If Not Err Then
                _DetalleIngreso()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes a label file from text the caller already has, for example text returned earlier by
    ''' Conjunto or Producto. It sets the user, label and extension fields and then calls
    ''' _ArchivoEtiqueta with the given type and file number.
    ''' </summary>
    Public Sub GeneraArchivo(ByVal sIDUsuario As String, ByVal iIDEtiqueta As Integer, ByVal iTipoEtiqueta As TipoEtiqueta, ByVal sExtension As String, ByVal sCadenaEtiqueta As String, Optional ByVal iNumeroArchivo As Integer = 1)
        ' Like the other public methods, this one resets _Err and _ErrorStr first, so only the
        ' checks below decide whether the file is written.
        _Err = False
        _ErrorStr = Nothing
        ' As with the other methods, each failing check overwrites _ErrorStr, so only the last
        ' missing value is named.
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        ' Comparing an enum with Nothing compares it with zero. A TipoEtiqueta member whose value
        ' is 0 is therefore reported as missing.
        If iTipoEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el TipoEtiqueta"
        End If
        If sExtension = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Extension"
        End If
        If sCadenaEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta la CadenaEtiqueta"
        End If
        If Not _Err Then
            _IDUsuario = sIDUsuario
            _IDEtiqueta = iIDEtiqueta
            _Extension = sExtension
            ' iIDEtiqueta is not checked, so 0 is stored in _IDEtiqueta as given. iNumeroArchivo
            ' defaults to 1, the same number the private label methods pass.
            _ArchivoEtiqueta(sCadenaEtiqueta, iTipoEtiqueta, iNumeroArchivo)
        End If
    End Sub

    ''' <summary>
    ''' Builds a quality-control label for a set inside a transaction the caller supplies. Unlike
    ''' Conjunto, it takes the label id directly and generates the code before loading the label
    ''' data.
    ''' </summary>
    Public Sub ControlCalidad(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDNivelImpresionEtiqueta As Integer, ByVal iIDEtiqueta As Integer, ByRef sCadenaEtiqueta As String, ByRef sExtension As String, ByVal oTransaccionDB As Object)
        Dim bControlCalidad As Boolean = True
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 8

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If iIDEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDEtiqueta"
        End If
        ' The transaction is rejected when it is Nothing or when its ToString gives an empty
        ' string, because a String compared with Nothing counts as empty.
        If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDConjunto = sIDConjunto
            _IDUsuario = sIDUsuario
            _IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            _IDEtiqueta = iIDEtiqueta
            ' The caller's transaction is kept in _TransaccionDB, so the steps that follow can
            ' work inside the caller's transaction rather than opening their own.
            _TransaccionDB = oTransaccionDB
            ' Genera el codigo y lo almacena en el arrgglo
            _Conjunto(bControlCalidad, sCadenaEtiqueta)

            ' _DatosEtiqueta runs after _Conjunto here, loading the label chosen by iIDEtiqueta.
            ' sExtension is set only when both steps succeed.
            If Not Err Then
                ' Realiza la configuracion de la etiuqueta
                _DatosEtiqueta()
                If Not Err Then
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a set-split label. The arguments, checks, stored fields and call order are the same
    ''' as in ControlCalidad.
    ''' </summary>
    Public Sub DivisionConjunto(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDNivelImpresionEtiqueta As Integer, ByVal iIDEtiqueta As Integer, ByRef sCadenaEtiqueta As String, ByRef sExtension As String, ByVal oTransaccionDB As Object)
        ' The flag is True, as in ControlCalidad, so both methods call the flag-first _Conjunto
        ' form with the same kind of arguments.
        Dim bDivisionConjunto As Boolean = True
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = 8

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If iIDEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDEtiqueta"
        End If
        If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If Not _Err Then
            ' Graba en el objeto
            _IDBodega = lIDBodega
            _IDCompania = lIDCompania
            _IDConjunto = sIDConjunto
            _IDUsuario = sIDUsuario
            _IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            _IDEtiqueta = iIDEtiqueta
            _TransaccionDB = oTransaccionDB
            ' Genera el codigo y lo almacena en el arrgglo
            _Conjunto(bDivisionConjunto, sCadenaEtiqueta)

            If Not Err Then
                ' Realiza la configuracion de la etiuqueta
                _DatosEtiqueta()
                If Not Err Then
                    sExtension = _Extension
                End If
            End If
        End If
    End Sub

#End Region

#Region "Propiedades"

#End Region

End Class
