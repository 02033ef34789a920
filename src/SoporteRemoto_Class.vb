' Runs six queries for one shipment detail and writes each result, as XML, to a fixed file on the
' local disk. SoporteSurtido calls the query helpers in a fixed order, and each helper loads a
' query object with the filter values held by this instance. Each helper then calls the object's
' Selecciona with a specific query type and hands the DataSet to _Escribe. A failed query copies
' its Err and ErrorStr into the inherited error fields, and the chain stops at that point.
Imports System
Imports System.IO
Imports System.Data
Imports System.Text
Imports System.Xml

''' <summary>
''' Holds the filters the queries read. IDEmbarque and IDDetalleEmbarque should be set before
''' calling SoporteSurtido. IDBodega and IDCompania are passed only to the output-document query.
''' </summary>
Public Class SoporteRemoto_Class
    Inherits LORSANIX.EntidadGenerica_Class

    Private _Comando As Object
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Int64
    Private _IDCompania As Int64
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Int64

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Any assignment, even Nothing, also sets _EsTransaccion to True, and no code here
            ' sets it back to False.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int64)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Int64)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Int64
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Int64)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    ''' <summary>
    ''' Serializes the whole DataSet, including every table it holds, to one hard-coded path.
    ''' </summary>
    Private Sub _Escribe(ByVal ConjuntoDatos As DataSet)
        Dim path As String = "C:\SoporteSurtido.xml"

        ' FileMode.Create truncates an existing file, so each call replaces what the previous call
        ' wrote. After six successful steps, the file holds only the dataset from
        ' _RegistroSurtido.
        Dim archivo As New FileStream(path, FileMode.Create, FileAccess.ReadWrite)
        ' Encoding.Unicode makes the file UTF-16 rather than UTF-8.
        Dim EscritorXml As New XmlTextWriter(archivo, Encoding.Unicode)
        ConjuntoDatos.WriteXml(EscritorXml)
        ' Closing the XmlTextWriter also closes the FileStream beneath it, which releases the file
        ' before the next step reopens it.
        EscritorXml.Close()
    End Sub

    Private Sub _RegistroSurtido()
        Dim RegistroSurtido As RegistroSurtido_Class = New RegistroSurtido_Class()

        ' Rows come back ascending by document, detail and subdetail, and then by time within each
        ' subdetail.
        RegistroSurtido.CampoOrdena = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        RegistroSurtido.TipoOrdena = "ASC"
        RegistroSurtido.IDEmbarque = IDEmbarque
        RegistroSurtido.IDDetalleEmbarque = IDDetalleEmbarque

        Dim ConjuntoDatos As DataSet = RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.TodoDeDetalleEmbarque)

        ' Same pattern in every helper: write on success, otherwise copy the query object's error
        ' flag and text into this instance so SoporteSurtido can see the failure.
        If RegistroSurtido.Err = False Then
            Me._Escribe(ConjuntoDatos)
        Else
            Me._Err = RegistroSurtido.Err
            Me._ErrorStr = RegistroSurtido.ErrorStr
        End If

        ' The dataset is disposed on both the success and the error path.
        If Not ConjuntoDatos Is Nothing Then
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If

        RegistroSurtido = Nothing
    End Sub

    Private Sub _DetalleTareaSurtido()
        Dim DetalleTareaSurtido As DetalleTareaSurtido_Class = New DetalleTareaSurtido_Class()

        ' Task details are sorted only by IDTarea, ascending.
        DetalleTareaSurtido.CampoOrdena = "IDTarea"
        DetalleTareaSurtido.TipoOrdena = "ASC"
        DetalleTareaSurtido.IDEmbarque = IDEmbarque
        DetalleTareaSurtido.IDDetalleEmbarque = IDDetalleEmbarque

        Dim ConjuntoDatos As DataSet = DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TodoDeDetalleEmbarque)

        If DetalleTareaSurtido.Err = False Then
            Me._Escribe(ConjuntoDatos)
        Else
            Me._Err = DetalleTareaSurtido.Err
            Me._ErrorStr = DetalleTareaSurtido.ErrorStr
        End If

        DetalleTareaSurtido = Nothing

        If Not ConjuntoDatos Is Nothing Then
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If
    End Sub

    Private Sub _Tarea()
        Dim Tarea As Tarea_Class = New Tarea_Class()

        Tarea.CampoOrdena = "IDTarea"
        Tarea.TipoOrdena = "ASC"
        Tarea.IDEmbarque = IDEmbarque
        Tarea.IDDetalleEmbarque = IDDetalleEmbarque


        Dim ConjuntoDatos As DataSet = Tarea.Selecciona(Tarea_Class.TipoConsulta.TodoDeDetalleEmbarqueSTT)

        If Tarea.Err = False Then
            Me._Escribe(ConjuntoDatos)
        Else
            Me._Err = Tarea.Err
            Me._ErrorStr = Tarea.ErrorStr
        End If

        If Not ConjuntoDatos Is Nothing Then
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If

        Tarea = Nothing
    End Sub

    Private Sub _DesgloseDetalleSalida()
        Dim DesgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class = New DesgloseDetalleTareaSurtido_Class()

        DesgloseDetalleTareaSurtido.CampoOrdena = "IDTarea"
        DesgloseDetalleTareaSurtido.TipoOrdena = "ASC"
        DesgloseDetalleTareaSurtido.IDEmbarque = IDEmbarque
        DesgloseDetalleTareaSurtido.IDDetalleEmbarque = IDDetalleEmbarque


        ' Filters by a single shipment detail through DeUnDetalleEmbarque, and sorts by IDTarea
        ' like the two task queries.
        Dim ConjuntoDatos As DataSet = DesgloseDetalleTareaSurtido.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnDetalleEmbarque)

        If DesgloseDetalleTareaSurtido.Err = False Then
            Me._Escribe(ConjuntoDatos)
        Else
            Me._Err = DesgloseDetalleTareaSurtido.Err
            Me._ErrorStr = DesgloseDetalleTareaSurtido.ErrorStr
        End If

        DesgloseDetalleTareaSurtido = Nothing

        If Not ConjuntoDatos Is Nothing Then
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If
    End Sub

    Private Sub _DetalleSalida()
        Dim DetalleSalida As DetalleSalida_Class = New DetalleSalida_Class()

        ' Same document, detail and subdetail ordering as the picking records, without the time
        ' column.
        DetalleSalida.CampoOrdena = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        DetalleSalida.TipoOrdena = "ASC"
        DetalleSalida.IDEmbarque = IDEmbarque
        DetalleSalida.IDDetalleEmbarque = IDDetalleEmbarque


        Dim ConjuntoDatos As DataSet = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoConEmbarque)

        If DetalleSalida.Err = False Then
            Me._Escribe(ConjuntoDatos)
        Else
            Me._Err = DetalleSalida.Err
            Me._ErrorStr = DetalleSalida.ErrorStr
        End If

        DetalleSalida = Nothing

        If Not ConjuntoDatos Is Nothing Then
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If
    End Sub

    Private Sub _DocumentoSalida()
        Dim DocumentoSalida As DocumentoSalida_Class = New DocumentoSalida_Class()

        DocumentoSalida.CampoOrdena = "IDDocumentoSalida"
        DocumentoSalida.TipoOrdena = "ASC"
        ' This is the only query that also filters by warehouse and company; the other five use
        ' only the two shipment identifiers.
        DocumentoSalida.IDBodega = IDBodega
        DocumentoSalida.IDCompania = IDCompania
        DocumentoSalida.IDEmbarque = IDEmbarque
        DocumentoSalida.IDDetalleEmbarque = IDDetalleEmbarque

        Dim ConjuntoDatos As DataSet = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.EnEmbarque)

        If DocumentoSalida.Err = False Then
            Me._Escribe(ConjuntoDatos)
        Else
            Me._Err = DocumentoSalida.Err
            Me._ErrorStr = DocumentoSalida.ErrorStr
        End If

        DocumentoSalida = Nothing

        If Not ConjuntoDatos Is Nothing Then
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each later step runs only while _Err is still False. If _Err is already True when this is
    ''' called, no query runs at all. Example: if _Tarea fails, _DetalleTareaSurtido and
    ''' _RegistroSurtido never run. The file then keeps the dataset written by
    ''' _DesgloseDetalleSalida, and ErrorStr holds the task query's error text.
    ''' </summary>
    Public Sub SoporteSurtido(ByVal ConjuntoDatos As DataSet)
        Me._DocumentoSalida()
        If Me._Err = False Then
            Me._DetalleSalida()
            If Me._Err = False Then
                Me._DesgloseDetalleSalida()
                If Me._Err = False Then
                    Me._Tarea()
                    If Me._Err = False Then
                        Me._DetalleTareaSurtido()
                        If Me._Err = False Then
                            ' Last step. When it succeeds, its dataset overwrites everything
                            ' written by the earlier steps.
                            Me._RegistroSurtido()
                        End If
                    End If

                End If
            End If
        End If

    End Sub
End Class
