' Reads pending inbound export documents (header plus detail lines) from an interface database and
' marks them as processed. The private query builders produce DataSets through DBNew_ClassWS after
' switching it to the interface connection. The mapping methods turn each row set into lists of
' this class, each holding its detail lines. The CambiaEstadoInterfaz methods then move rows from
' interface state 1 to 2. Every step records its outcome in the shared _Err and _ErrorStr fields,
' so callers should read Err and ErrorStr after each call before using the result.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System
Imports System.Data.SqlTypes

Public Class DocumentoIngresoExport_Class
#Region " Propiedades de Clase "
    Private _IDDocumentoIngreso As String
    Private _IDBodega As String
    Private _IDCompania As String
    Private _IDTipoIngreso As Integer
    Private _IDEstadoIngreso As Integer
    Private _IDProcedencia As Integer
    Private _IDOrigen As String
    Private _IDCondicionIngreso As Integer
    Private _IDDestino As String
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaDocumento As Date
    Private _FechaInicio As Date
    Private _FechaFin As Date
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    ''' <summary>
    ''' Interface state of the header row; the queries only read rows where it is 1, and the update
    ''' methods move it to 2.
    ''' </summary>
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Filled from the table's DateTime column, not from a column named FechaHora.
    ''' </summary>
    Private _FechaHora As Date
    Private _IDMotivoAjuste As String
    Private _IDClaseMotivoAjuste As Integer
    ''' <summary>
    ''' Not a table column; it is looked up through ReferenciaValor using the document's
    ''' IDMotivoAjuste as the key.
    ''' </summary>
    Private _CuentaContable As String
    ''' <summary>
    ''' Detail lines of this header. It stays Nothing on objects built by _SeleccionaTipoIngreso and
    ''' on new instances until a list is assigned.
    ''' </summary>
    Private _DetalleIngresoExportacion As List(Of DetalleIngresoExport_Class)


    Public Property IDDocumentoIngreso() As String
        Set(ByVal Value As String)

            Me._IDDocumentoIngreso = Value

        End Set
        Get
            Return Me._IDDocumentoIngreso
        End Get
    End Property

    Public Property IDBodega() As String
        Set(ByVal Value As String)

            Me._IDBodega = Value

        End Set
        Get
            Return Me._IDBodega
        End Get
    End Property

    Public Property IDCompania() As String
        Set(ByVal Value As String)

            Me._IDCompania = Value

        End Set
        Get
            Return Me._IDCompania
        End Get
    End Property

    Public Property IDTipoIngreso() As Integer
        Set(ByVal Value As Integer)

            Me._IDTipoIngreso = Value

        End Set
        Get
            Return Me._IDTipoIngreso
        End Get
    End Property

    Public Property IDEstadoIngreso() As Integer
        Set(ByVal Value As Integer)

            Me._IDEstadoIngreso = Value

        End Set
        Get
            Return Me._IDEstadoIngreso
        End Get
    End Property

    Public Property IDProcedencia() As Integer
        Set(ByVal Value As Integer)

            Me._IDProcedencia = Value

        End Set
        Get
            Return Me._IDProcedencia
        End Get
    End Property

    Public Property IDOrigen() As String
        Set(ByVal Value As String)

            Me._IDOrigen = Value

        End Set
        Get
            Return Me._IDOrigen
        End Get
    End Property

    Public Property IDCondicionIngreso() As Integer
        Set(ByVal Value As Integer)

            Me._IDCondicionIngreso = Value

        End Set
        Get
            Return Me._IDCondicionIngreso
        End Get
    End Property

    Public Property IDDestino() As String
        Set(ByVal Value As String)

            Me._IDDestino = Value

        End Set
        Get
            Return Me._IDDestino
        End Get
    End Property

    Public Property DocumentoReferencia() As String
        Set(ByVal Value As String)

            Me._DocumentoReferencia = Value

        End Set
        Get
            Return Me._DocumentoReferencia
        End Get
    End Property

    Public Property DocumentoAlternativo() As String
        Set(ByVal Value As String)

            Me._DocumentoAlternativo = Value

        End Set
        Get
            Return Me._DocumentoAlternativo
        End Get
    End Property

    Public Property FechaDocumento() As Date
        Set(ByVal Value As Date)

            Me._FechaDocumento = Value

        End Set
        Get
            Return Me._FechaDocumento
        End Get
    End Property

    Public Property FechaInicio() As Date
        Set(ByVal Value As Date)

            Me._FechaInicio = Value

        End Set
        Get
            Return Me._FechaInicio
        End Get
    End Property

    Public Property FechaFin() As Date
        Set(ByVal Value As Date)

            Me._FechaFin = Value

        End Set
        Get
            Return Me._FechaFin
        End Get
    End Property

    Public Property Observacion() As String
        Set(ByVal Value As String)

            Me._Observacion = Value

        End Set
        Get
            Return Me._Observacion
        End Get
    End Property

    Public Property Nota1() As String
        Set(ByVal Value As String)

            Me._Nota1 = Value

        End Set
        Get
            Return Me._Nota1
        End Get
    End Property

    Public Property Nota2() As String
        Set(ByVal Value As String)

            Me._Nota2 = Value

        End Set
        Get
            Return Me._Nota2
        End Get
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Set(ByVal Value As Integer)

            Me._IDEstadoInterfaz = Value

        End Set
        Get
            Return Me._IDEstadoInterfaz
        End Get
    End Property

    Public Property FechaHora() As Date
        Set(ByVal Value As Date)

            Me._FechaHora = Value

        End Set
        Get
            Return Me._FechaHora
        End Get
    End Property

    Public Property IDMotivoAjuste() As String
        Set(ByVal Value As String)

            Me._IDMotivoAjuste = Value

        End Set
        Get
            Return Me._IDMotivoAjuste
        End Get
    End Property

    Public Property IDClaseMotivoAjuste() As Integer
        Set(ByVal Value As Integer)

            Me._IDClaseMotivoAjuste = Value

        End Set
        Get
            Return Me._IDClaseMotivoAjuste
        End Get
    End Property

    Public Property CuentaContable() As String
        Set(ByVal Value As String)

            Me._CuentaContable = Value

        End Set
        Get
            Return Me._CuentaContable
        End Get
    End Property

    Public Property DetalleIngresoExportacion() As List(Of DetalleIngresoExport_Class)
        Set(ByVal Value As List(Of DetalleIngresoExport_Class))
            _DetalleIngresoExportacion = Value
        End Set
        Get
            Return _DetalleIngresoExportacion
        End Get
    End Property
#End Region


#Region "Selecciona documentos de ingreso"
    ''' <summary>
    ''' Doubles every single quote so the value stays inside the quoted SQL literal it is spliced
    ''' into, e.g. O'Neil becomes O''Neil. A Nothing argument is passed through Replace as is.
    ''' </summary>
    Private Shared Function _ValorSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds one flat row per detail line joined to its header, keeping only rows whose header and
    ''' detail are both in interface state 1. The join also matches on company, warehouse and
    ''' document, so a detail only pairs with its own header.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim oDatos As New DBNew_ClassWS
        Dim lComandoSQL As String

        lComandoSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, DI.IDCompania, DI.IDTipoIngreso, DI.IDEstadoIngreso, DI.IDProcedencia,"
        lComandoSQL = lComandoSQL & " DI.IDOrigen, DI.IDCondicionIngreso, DI.IDDestino, DI.DocumentoReferencia, DI.DocumentoAlternativo, DI.FechaDocumento,"
        lComandoSQL = lComandoSQL & " DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, DI.IDEstadoInterfaz, DI.DateTime, DI.IDClaseMotivoAjuste, DI.IDMotivoAjuste,"
        lComandoSQL = lComandoSQL & " DeI.IDDetalleIngreso,DeI.IDProducto, DeI.IDEstadoIngreso, DeI.LoteFabricante, DeI.LoteProveedor, DeI.FacturaOriginal,"
        lComandoSQL = lComandoSQL & " DeI.NumeroPartidaOriginal, DeI.FechaFactura, DeI.FechaCaducidad, DeI.CantidadImportada, DeI.CantidadPedida, DeI.CantidadRecibida,"
        lComandoSQL = lComandoSQL & " DeI.CantidadAduana, DeI.Precio, DeI.Costo, DeI.Importe,DeI.IVA,DeI.IEPS,DeI.Observacion AS ObservacionDetalle,DeI.Nota1 AS Nota1Detalle,DeI.Nota2 AS Nota2Detalle,DeI.IDEstadoCalidad"
        lComandoSQL = lComandoSQL & " FROM DocumentoIngresoExportacion DI(NOLOCK)"
        lComandoSQL = lComandoSQL & "       INNER JOIN DetalleIngresoExportacion DeI(NOLOCK)ON DI.IDCompania=DeI.IDCompania AND DI.IDBodega=DeI.IDBodega"
        lComandoSQL = lComandoSQL & "           AND DI.IDDocumentoIngreso=DeI.IDDocumentoIngreso AND DI.IDEstadoInterfaz=DeI.IDEstadoInterfaz"

        lComandoSQL = lComandoSQL & " WHERE DI.IDEstadoInterfaz = 1 AND DeI.IDEstadoInterfaz = 1"
        ' For strings, comparing with Nothing in VB treats Nothing and "" alike, so a filter is
        ' only added for non-empty values.
        If Me.IDDocumentoIngreso <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDDocumentoIngreso = '" & _ValorSQL(Me.IDDocumentoIngreso) & "'"
        End If
        If Me.IDBodega <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDBodega = '" & _ValorSQL(Me.IDBodega.ToString()) & "'"
        End If
        If Me.IDCompania <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDCompania = '" & _ValorSQL(Me.IDCompania.ToString()) & "'"
        End If
        ' For an Integer, Nothing means 0, so an IDTipoIngreso of 0 adds no type filter and
        ' returns every type.
        If Me.IDTipoIngreso <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDTipoIngreso = " & Me.IDTipoIngreso.ToString()
        End If
        ' The ordering is required: _SeleccionaDocumentoIngreso groups detail rows by watching for
        ' a change of IDDocumentoIngreso. Without it, rows of one document could be split into
        ' several header objects.
        lComandoSQL = lComandoSQL & " ORDER BY DI.IDDocumentoIngreso"
        ' The connection must be switched to the interface database before the query runs.
        oDatos.CambiaCadenaConexionInterfaz()
        Dim lDs As DataSet = oDatos.ObtienConsulta(lComandoSQL)
        ' Copies the data layer's error state so the caller of this method can test _Err before
        ' touching the returned DataSet.
        _Err = oDatos.Err
        _ErrorStr = oDatos.ErrorStr
        oDatos = Nothing
        '...Si se produjo un error lo devuelve
        '...Si no se encontró registro alguno talvés de est deuelve la excepción
        Return lDs
    End Function

    ''' <summary>
    ''' Returns the distinct IDTipoIngreso values of pending headers, using the same optional
    ''' filters as _Selecciona. The WHERE clause only tests the header state, but the join's state
    ''' equality means matching detail rows are also in state 1. No order is imposed on the types.
    ''' </summary>
    Private Function _SeleccionaTipoIngresoPendientes() As DataSet
        Dim oDatos As New DBNew_ClassWS
        Dim lComandoSQL As String

        lComandoSQL = "SELECT DISTINCT DI.IDTipoIngreso"
        lComandoSQL = lComandoSQL & " FROM DocumentoIngresoExportacion DI(NOLOCK)"
        lComandoSQL = lComandoSQL & "       INNER JOIN DetalleIngresoExportacion DeI(NOLOCK)ON DI.IDCompania=DeI.IDCompania AND DI.IDBodega=DeI.IDBodega"
        lComandoSQL = lComandoSQL & "           AND DI.IDDocumentoIngreso=DeI.IDDocumentoIngreso AND DI.IDEstadoInterfaz=DeI.IDEstadoInterfaz"

        lComandoSQL = lComandoSQL & " WHERE DI.IDEstadoInterfaz = 1"
        If Me.IDDocumentoIngreso <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDDocumentoIngreso = '" & _ValorSQL(Me.IDDocumentoIngreso) & "'"
        End If
        If Me.IDBodega <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDBodega = '" & _ValorSQL(Me.IDBodega.ToString()) & "'"
        End If
        If Me.IDCompania <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDCompania = '" & _ValorSQL(Me.IDCompania.ToString()) & "'"
        End If
        If Me.IDTipoIngreso <> Nothing Then
            lComandoSQL = lComandoSQL & " AND DI.IDTipoIngreso = " & Me.IDTipoIngreso.ToString()
        End If
        oDatos.CambiaCadenaConexionInterfaz()
        Dim lDs As DataSet = oDatos.ObtienConsulta(lComandoSQL)
        _Err = oDatos.Err
        _ErrorStr = oDatos.ErrorStr
        oDatos = Nothing
        '...Si se produjo un error lo devuelve
        '...Si no se encontró registro alguno talvés de est deuelve la excepción
        Return lDs
    End Function
#End Region

#Region "Selecciona documentos de ingresos"

    ''' <summary>
    ''' Turns the flat join into a list of headers, each with its detail list. A header is created
    ''' whenever IDDocumentoIngreso differs from the previous row's. The detail list built so far is
    ''' then attached to the previous header and a fresh list is started. Example: rows A, A, B give
    ''' header A with two details and header B with one. B's list is attached after the loop. On
    ''' error, empty result or exception it returns Nothing with _Err set.
    ''' </summary>
    Private Function _SeleccionaDocumentoIngreso() As List(Of DocumentoIngresoExport_Class)
        Dim Ds As DataSet = Me._Selecciona()

        Dim lData As DataTable

        Dim lListaDocumentos As New List(Of DocumentoIngresoExport_Class)
        Dim lListaDetalleIngreso As New List(Of DetalleIngresoExport_Class)
        ' Starts empty so the first row always opens a new header.
        Dim lIDIngreso As String = ""
        Dim lIndiceIngreso As Integer = 0
        Dim lIndiceDetalle As Integer = 0
        _SeleccionaDocumentoIngreso = Nothing
        Try
            ' Relies on _Selecciona having set _Err; if the query failed, the DataSet is not read
            ' and the result stays Nothing.
            If Not _Err Then
                lData = Ds.Tables.Item(0)
                If lData.Rows.Count > 0 Then
                    For lRow As Integer = 0 To lData.Rows.Count - 1
                        If lIDIngreso <> lData.Rows(lRow)("IDDocumentoIngreso") Then
                            If lIndiceIngreso > 0 Then
                                lListaDocumentos(lIndiceIngreso - 1).DetalleIngresoExportacion = lListaDetalleIngreso
                            End If
                            lListaDocumentos.Add(New DocumentoIngresoExport_Class)
                            ' The document key is kept untranslated, so it still matches the
                            ' interface tables when passed to CambiaEstadoInterfaz.
                            lListaDocumentos(lIndiceIngreso).IDDocumentoIngreso = lData.Rows(lRow)("IDDocumentoIngreso")

                            ' Warehouse and company are converted with ReferenciaValor under the
                            ' row's raw company and the VALORINTERFAZ option, so the returned
                            ' values may differ from what is stored in the table.
                            lListaDocumentos(lIndiceIngreso).IDBodega = General_ModuleWS.ReferenciaValor(lData.Rows(lRow)("IDCompania"), "IDBodega", lData.Rows(lRow)("IDBodega"), General_ModuleWS.OpcionReferencia.VALORINTERFAZ)
                            lListaDocumentos(lIndiceIngreso).IDCompania = General_ModuleWS.ReferenciaValor(lData.Rows(lRow)("IDCompania"), "IDCompania", lData.Rows(lRow)("IDCompania"), General_ModuleWS.OpcionReferencia.VALORINTERFAZ)
                            lListaDocumentos(lIndiceIngreso).IDTipoIngreso = lData.Rows(lRow)("IDTipoIngreso")
                            ' Assigning Nothing gives the type's default: 0 for Integer fields,
                            ' the minimum Date for Date fields and Nothing for strings. A null
                            ' column is therefore not distinguishable from 0 or the minimum date
                            ' afterwards.
                            lListaDocumentos(lIndiceIngreso).IDEstadoIngreso = IIf(lData.Rows(lRow).IsNull("IDEstadoIngreso"), Nothing, lData.Rows(lRow)("IDEstadoIngreso"))
                            lListaDocumentos(lIndiceIngreso).IDProcedencia = IIf(lData.Rows(lRow).IsNull("IDProcedencia"), Nothing, lData.Rows(lRow)("IDProcedencia"))
                            lListaDocumentos(lIndiceIngreso).IDOrigen = lData.Rows(lRow)("IDOrigen")
                            lListaDocumentos(lIndiceIngreso).IDCondicionIngreso = lData.Rows(lRow)("IDCondicionIngreso")
                            lListaDocumentos(lIndiceIngreso).IDDestino = IIf(lData.Rows(lRow).IsNull("IDDestino"), Nothing, lData.Rows(lRow)("IDDestino"))
                            lListaDocumentos(lIndiceIngreso).DocumentoReferencia = IIf(lData.Rows(lRow).IsNull("DocumentoReferencia"), Nothing, lData.Rows(lRow)("DocumentoReferencia"))
                            lListaDocumentos(lIndiceIngreso).DocumentoAlternativo = IIf(lData.Rows(lRow).IsNull("DocumentoAlternativo"), Nothing, lData.Rows(lRow)("DocumentoAlternativo"))
                            lListaDocumentos(lIndiceIngreso).FechaDocumento = IIf(lData.Rows(lRow).IsNull("FechaDocumento"), Nothing, lData.Rows(lRow)("FechaDocumento"))
                            lListaDocumentos(lIndiceIngreso).FechaInicio = IIf(lData.Rows(lRow).IsNull("FechaInicio"), Nothing, lData.Rows(lRow)("FechaInicio"))
                            lListaDocumentos(lIndiceIngreso).FechaFin = IIf(lData.Rows(lRow).IsNull("FechaFin"), Nothing, lData.Rows(lRow)("FechaFin"))
                            lListaDocumentos(lIndiceIngreso).Observacion = IIf(lData.Rows(lRow).IsNull("Observacion"), Nothing, lData.Rows(lRow)("Observacion"))
                            lListaDocumentos(lIndiceIngreso).Nota1 = IIf(lData.Rows(lRow).IsNull("Nota1"), Nothing, lData.Rows(lRow)("Nota1"))
                            lListaDocumentos(lIndiceIngreso).Nota2 = IIf(lData.Rows(lRow).IsNull("Nota2"), Nothing, lData.Rows(lRow)("Nota2"))
                            lListaDocumentos(lIndiceIngreso).IDEstadoInterfaz = IIf(lData.Rows(lRow).IsNull("IDEstadoInterfaz"), Nothing, lData.Rows(lRow)("IDEstadoInterfaz"))

                            lListaDocumentos(lIndiceIngreso).FechaHora = IIf(lData.Rows(lRow).IsNull("DateTime"), Nothing, lData.Rows(lRow)("DateTime"))
                            ' Both CuentaContable and IDMotivoAjuste are resolved from the same
                            ' IDMotivoAjuste key, under different reference names. When the column
                            ' is null both keep their defaults, so the inner IIf null test never
                            ' takes its Nothing branch.
                            If Not lData.Rows(lRow).IsNull("IDMotivoAjuste") Then
                                lListaDocumentos(lIndiceIngreso).CuentaContable = IIf(lData.Rows(lRow).IsNull("IDMotivoAjuste"), Nothing, General_ModuleWS.ReferenciaValor(lData.Rows(lRow)("IDCompania"), "CuentaContable", lData.Rows(lRow)("IDMotivoAjuste"), General_ModuleWS.OpcionReferencia.VALORINTERFAZ))
                            End If
                            If Not lData.Rows(lRow).IsNull("IDMotivoAjuste") Then
                                lListaDocumentos(lIndiceIngreso).IDMotivoAjuste = IIf(lData.Rows(lRow).IsNull("IDMotivoAjuste"), Nothing, General_ModuleWS.ReferenciaValor(lData.Rows(lRow)("IDCompania"), "IDMotivoAjuste", lData.Rows(lRow)("IDMotivoAjuste"), General_ModuleWS.OpcionReferencia.VALORINTERFAZ))
                            End If

                            ' Advancing the header index here makes lIndiceIngreso - 1 point at
                            ' the header just created for the detail code below. The detail index
                            ' and list restart for the new document.
                            lIndiceIngreso += 1
                            lIndiceDetalle = 0
                            lListaDetalleIngreso = Nothing
                            lListaDetalleIngreso = New List(Of DetalleIngresoExport_Class)
                        End If

                        ' Runs for every row, including the first row of each document, so each
                        ' row yields exactly one detail line.
                        lListaDetalleIngreso.Add(New DetalleIngresoExport_Class)
                        lListaDetalleIngreso(lIndiceDetalle).IDDocumentoIngreso = lData.Rows(lRow)("IDDocumentoIngreso")
                        lListaDetalleIngreso(lIndiceDetalle).IDDetalleIngreso = lData.Rows(lRow)("IDDetalleIngreso")
                        ' Details reuse the parent's already translated company and warehouse
                        ' instead of translating again.
                        lListaDetalleIngreso(lIndiceDetalle).IDCompania = lListaDocumentos(lIndiceIngreso - 1).IDCompania
                        lListaDetalleIngreso(lIndiceDetalle).IDBodega = lListaDocumentos(lIndiceIngreso - 1).IDBodega

                        lListaDetalleIngreso(lIndiceDetalle).IDProducto = lData.Rows(lRow)("IDProducto")
                        lListaDetalleIngreso(lIndiceDetalle).IDEstadoIngreso = IIf(lData.Rows(lRow).IsNull("IDEstadoIngreso"), Nothing, lData.Rows(lRow)("IDEstadoIngreso"))
                        ' DocumentoAlternativo, IDEstadoInterfaz and DateTime exist in the query
                        ' only as header columns, so details receive the header's values.
                        lListaDetalleIngreso(lIndiceDetalle).DocumentoAlternativo = IIf(lData.Rows(lRow).IsNull("DocumentoAlternativo"), Nothing, lData.Rows(lRow)("DocumentoAlternativo"))
                        lListaDetalleIngreso(lIndiceDetalle).LoteFabricante = IIf(lData.Rows(lRow).IsNull("LoteFabricante"), Nothing, lData.Rows(lRow)("LoteFabricante"))
                        lListaDetalleIngreso(lIndiceDetalle).LoteProveedor = IIf(lData.Rows(lRow).IsNull("LoteProveedor"), Nothing, lData.Rows(lRow)("LoteProveedor"))
                        lListaDetalleIngreso(lIndiceDetalle).FacturaOriginal = IIf(lData.Rows(lRow).IsNull("FacturaOriginal"), Nothing, lData.Rows(lRow)("FacturaOriginal"))
                        lListaDetalleIngreso(lIndiceDetalle).NumeroPartidaOriginal = IIf(lData.Rows(lRow).IsNull("NumeroPartidaOriginal"), Nothing, lData.Rows(lRow)("NumeroPartidaOriginal"))
                        lListaDetalleIngreso(lIndiceDetalle).FechaFactura = IIf(lData.Rows(lRow).IsNull("FechaFactura"), Nothing, lData.Rows(lRow)("FechaFactura"))
                        lListaDetalleIngreso(lIndiceDetalle).FechaCaducidad = IIf(lData.Rows(lRow).IsNull("FechaCaducidad"), Nothing, lData.Rows(lRow)("FechaCaducidad"))
                        lListaDetalleIngreso(lIndiceDetalle).CantidadImportada = IIf(lData.Rows(lRow).IsNull("CantidadImportada"), Nothing, lData.Rows(lRow)("CantidadImportada"))
                        lListaDetalleIngreso(lIndiceDetalle).CantidadPedida = IIf(lData.Rows(lRow).IsNull("CantidadPedida"), Nothing, lData.Rows(lRow)("CantidadPedida"))
                        lListaDetalleIngreso(lIndiceDetalle).CantidadRecibida = IIf(lData.Rows(lRow).IsNull("CantidadRecibida"), Nothing, lData.Rows(lRow)("CantidadRecibida"))
                        ' Read without a null check, so a null CantidadAduana raises an exception
                        ' that the Catch turns into _Err and ex.Message.
                        lListaDetalleIngreso(lIndiceDetalle).CantidadAduana = lData.Rows(lRow)("CantidadAduana")
                        lListaDetalleIngreso(lIndiceDetalle).Precio = IIf(lData.Rows(lRow).IsNull("Precio"), Nothing, lData.Rows(lRow)("Precio"))
                        lListaDetalleIngreso(lIndiceDetalle).Costo = IIf(lData.Rows(lRow).IsNull("Costo"), Nothing, lData.Rows(lRow)("Costo"))
                        lListaDetalleIngreso(lIndiceDetalle).Importe = IIf(lData.Rows(lRow).IsNull("Importe"), Nothing, lData.Rows(lRow)("Importe"))
                        lListaDetalleIngreso(lIndiceDetalle).IVA = IIf(lData.Rows(lRow).IsNull("IVA"), Nothing, lData.Rows(lRow)("IVA"))
                        lListaDetalleIngreso(lIndiceDetalle).IEPS = IIf(lData.Rows(lRow).IsNull("IEPS"), Nothing, lData.Rows(lRow)("IEPS"))
                        lListaDetalleIngreso(lIndiceDetalle).Observacion = IIf(lData.Rows(lRow).IsNull("ObservacionDetalle"), Nothing, lData.Rows(lRow)("ObservacionDetalle"))
                        lListaDetalleIngreso(lIndiceDetalle).Nota1 = IIf(lData.Rows(lRow).IsNull("Nota1Detalle"), Nothing, lData.Rows(lRow)("Nota1Detalle"))
                        lListaDetalleIngreso(lIndiceDetalle).Nota2 = IIf(lData.Rows(lRow).IsNull("Nota2Detalle"), Nothing, lData.Rows(lRow)("Nota2Detalle"))
                        lListaDetalleIngreso(lIndiceDetalle).IDEstadoCalidad = IIf(lData.Rows(lRow).IsNull("IDEstadoCalidad"), Nothing, lData.Rows(lRow)("IDEstadoCalidad"))
                        lListaDetalleIngreso(lIndiceDetalle).IDEstadoInterfaz = IIf(lData.Rows(lRow).IsNull("IDEstadoInterfaz"), Nothing, lData.Rows(lRow)("IDEstadoInterfaz"))

                        lListaDetalleIngreso(lIndiceDetalle).FechaHora = IIf(lData.Rows(lRow).IsNull("DateTime"), Nothing, lData.Rows(lRow)("DateTime"))

                        lIndiceDetalle += 1
                        ' Remembered after the detail is added so the next row can tell whether it
                        ' starts a new document.
                        lIDIngreso = lData.Rows(lRow)("IDDocumentoIngreso")
                    Next
                    ' Attaches the last document's details, which the loop only does when a later
                    ' document starts.
                    If lIndiceIngreso > 0 Then
                        lListaDocumentos(lIndiceIngreso - 1).DetalleIngresoExportacion = lListaDetalleIngreso
                    End If
                    _SeleccionaDocumentoIngreso = lListaDocumentos
                Else
                    ' No rows is reported as an error, keeping whatever message the data layer
                    ' left in _ErrorStr.
                    _Err = True
                    _ErrorStr = _ErrorStr
                End If
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
        ' Clearing the local does not affect the returned list, which is still referenced by the
        ' function's return variable.
        lListaDocumentos = Nothing
        lListaDetalleIngreso = Nothing
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not lData Is Nothing Then
            lData.Dispose()
            lData = Nothing
        End If
        Return _SeleccionaDocumentoIngreso
    End Function

    ''' <summary>
    ''' Builds one bare header object per pending IDTipoIngreso, with no other fields or details
    ''' filled. Empty results and exceptions are reported through _Err, and the function then
    ''' returns Nothing.
    ''' </summary>
    Private Function _SeleccionaTipoIngreso() As List(Of DocumentoIngresoExport_Class)
        Dim lListaDocumentos As New List(Of DocumentoIngresoExport_Class)
        Dim lListaDetalleIngreso As New List(Of DetalleIngresoExport_Class)
        _SeleccionaTipoIngreso = Nothing
        Dim Ds As DataSet = Me._SeleccionaTipoIngresoPendientes()

        Dim lData As DataTable

        Try
            If Not _Err Then
                lData = Ds.Tables.Item(0)
                If lData.Rows.Count > 0 Then
                    For lRow As Integer = 0 To lData.Rows.Count - 1

                        lListaDocumentos.Add(New DocumentoIngresoExport_Class)
                        ' The list index equals the row index because exactly one object is added
                        ' per row.
                        lListaDocumentos(lRow).IDTipoIngreso = lData.Rows(lRow)("IDTipoIngreso")

                    Next
                    _SeleccionaTipoIngreso = lListaDocumentos
                Else
                    _Err = True
                    _ErrorStr = _ErrorStr
                End If
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
        lListaDocumentos = Nothing
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not lData Is Nothing Then
            lData.Dispose()
            lData = Nothing
        End If
        Return _SeleccionaTipoIngreso
    End Function

    ''' <summary>
    ''' Public entry point. Set IDDocumentoIngreso, IDBodega, IDCompania or IDTipoIngreso on this
    ''' instance first to narrow the query, then check Err.
    ''' </summary>
    Public Function Selecciona() As List(Of DocumentoIngresoExport_Class)
        Return Me._SeleccionaDocumentoIngreso()
    End Function

    ''' <summary>
    ''' Public entry point returning pending entry types under the same filters as Selecciona.
    ''' </summary>
    Public Function SeleccionaTipoIngreso() As List(Of DocumentoIngresoExport_Class)
        Return Me._SeleccionaTipoIngreso()
    End Function
#End Region

#Region "Cambia estado de interfaz"
    ''' <summary>
    ''' Marks every listed document and all its detail lines as sent (state 1 to 2) in one batch
    ''' sent through EjecutaQuery. Rows are matched only by IDDocumentoIngreso, not by company or
    ''' warehouse. Because the key is untranslated in Selecciona's results, that list can be passed
    ''' straight back. An empty list produces an empty command string. The list itself is not
    ''' changed.
    ''' </summary>
    Public Sub CambiaEstadoInterfaz(ByRef _DocumentoIngresoExportacion As List(Of DocumentoIngresoExport_Class))
        Dim oDatos As New DBNew_ClassWS
        Dim lComandoSQLEncabezado As String = ""

        For lRow As Integer = 0 To _DocumentoIngresoExportacion.Count - 1
            ' Each document adds two statements separated by semicolons and newlines, so a list of
            ' three documents yields six UPDATEs in a single command.
            lComandoSQLEncabezado = lComandoSQLEncabezado & "  UPDATE DocumentoIngresoExportacion SET IDEstadoInterfaz=2 WHERE IDEstadoInterfaz=1 AND IDDocumentoIngreso='" & _ValorSQL(_DocumentoIngresoExportacion(lRow).IDDocumentoIngreso) & "';" & vbNewLine
            lComandoSQLEncabezado = lComandoSQLEncabezado & " UPDATE DetalleIngresoExportacion SET IDEstadoInterfaz=2 WHERE IDEstadoInterfaz=1 AND IDDocumentoIngreso='" & _ValorSQL(_DocumentoIngresoExportacion(lRow).IDDocumentoIngreso) & "';" & vbNewLine
        Next
        oDatos.CambiaCadenaConexionInterfaz()
        oDatos.EjecutaQuery(lComandoSQLEncabezado)
        _Err = oDatos.Err
        _ErrorStr = oDatos.ErrorStr
        oDatos = Nothing
    End Sub

    Public Sub CambiaEstadoInterfazDetalle(ByVal _lIDDocumentoIngreso As String, ByVal _lIDDetalleIngreso As String)
        Dim oDatos As New DBNew_ClassWS
        Dim lComandoSQLEncabezado As String

        lComandoSQLEncabezado = " UPDATE DetalleIngresoExportacion SET IDEstadoInterfaz=2 WHERE IDEstadoInterfaz=1 AND IDDocumentoIngreso='" & _ValorSQL(_lIDDocumentoIngreso) & "' AND IDDetalleIngreso = '" & _ValorSQL(_lIDDetalleIngreso) & "'; "
        ' The existence check runs after the line update in the same batch, so the line just
        ' updated no longer counts as pending.
        lComandoSQLEncabezado = lComandoSQLEncabezado & " IF NOT EXISTS(SELECT * FROM DetalleIngresoExportacion WHERE IDEstadoInterfaz=1 AND IDDocumentoIngreso='" & _ValorSQL(_lIDDocumentoIngreso) & "') "
        lComandoSQLEncabezado = lComandoSQLEncabezado & "      UPDATE DocumentoIngresoExportacion SET IDEstadoInterfaz=2 WHERE IDDocumentoIngreso='" & _ValorSQL(_lIDDocumentoIngreso) & "'" & vbNewLine
        oDatos.CambiaCadenaConexionInterfaz()
        oDatos.EjecutaQuery(lComandoSQLEncabezado)

        ' _Err and _ErrorStr are not refreshed from the data layer here, so they keep the values
        ' from the previous call.
        oDatos = Nothing
    End Sub

#End Region

#Region "Variables privadas de la clase"
    ''' <summary>
    ''' Shared by every method of the instance and overwritten by each query, so Err reflects only
    ''' the most recent operation.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String
#End Region

#Region "Propiedades para obtener Errores"
    ''' <summary>
    ''' True after a failed query, an exception while mapping, or a selection that found no rows.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Return Me._Err
        End Get
    End Property
    Public ReadOnly Property ErrorStr() As String
        Get
            Return Me._ErrorStr
        End Get
    End Property
#End Region

End Class
