''' <summary>
''' Holds one line of an export-invoice income breakdown and inserts it as a row of
''' DesgloseIngresoFacturaExportacion over the strConnInterfaz connection. Callers fill the
''' properties, may assign Comando to run inside an existing transaction, and then call Agrega.
''' Agrega has _Agrega build the INSERT text and execute it. Afterwards ErrorClass holds the
''' database object's error text and _Err its error flag; nothing here catches exceptions.
''' </summary>
Public Class DesgloseIngresoFacturaExportacion_Class

    Private _Comando As Object
    ''' <summary>
    ''' False by default, meaning each insert is executed on its own through EjecutaDB. Nothing sets
    ''' it back once the Comando setter has turned it on.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _ErrorClass As String
    Private _Err As Boolean
    Private _IDCompania As Integer
    Private _IDRecepcionTransporte As String
    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _FacturaOriginal As String
    Private _CantidadAduana As Double
    Private _CantidadRecibida As Double
    Private _Documentoalternativo As String
    Private _Importe As Double
    Private _IVA As Double
    Private _IEPS As Double
    Private _Nota1 As String
    Private _Fecha As String
    Private _IDUsuario As String
    Private _QR As String


    Public Property QR() As String
        Get
            Return _QR
        End Get
        Set(ByVal Value As String)
            _QR = Value
        End Set
    End Property
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning any value, even Nothing, marks the instance as transactional, so every
            ' later _Agrega passes Me.Comando to EjecutaDB.
            _EsTransaccion = True
        End Set
    End Property
    Public Property ErrorClass() As String
        Get
            Return _ErrorClass
        End Get
        Set(ByVal Value As String)
            _ErrorClass = Value
        End Set
    End Property
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDRecepcionTransporte() As String
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property
    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property
    Public Property FacturaOriginal() As String
        Get
            Return _FacturaOriginal
        End Get
        Set(ByVal Value As String)
            _FacturaOriginal = Value
        End Set
    End Property
    Public Property CantidadAduana() As Double
        Get
            Return _CantidadAduana
        End Get
        Set(ByVal Value As Double)
            _CantidadAduana = Value
        End Set
    End Property
    Public Property CantidadRecibida() As Double
        Get
            Return _CantidadRecibida
        End Get
        Set(ByVal Value As Double)
            _CantidadRecibida = Value
        End Set
    End Property
    Public Property Documentoalternativo() As String
        Get
            Return _Documentoalternativo
        End Get
        Set(ByVal Value As String)
            _Documentoalternativo = Value
        End Set
    End Property
    Public Property Importe() As Double
        Get
            Return _Importe
        End Get
        Set(ByVal Value As Double)
            _Importe = Value
        End Set
    End Property
    Public Property IVA() As Double
        Get
            Return _IVA
        End Get
        Set(ByVal Value As Double)
            _IVA = Value
        End Set
    End Property
    Public Property IEPS() As Double
        Get
            Return _IEPS
        End Get
        Set(ByVal Value As Double)
            _IEPS = Value
        End Set
    End Property
    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property
    Public Property Fecha() As String
        Get
            Return _Fecha
        End Get
        Set(ByVal Value As String)
            _Fecha = Value
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private Sub _Agrega()
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnInterfaz")

        strSQL = "INSERT INTO DesgloseIngresoFacturaExportacion (IDCompania,IDRecepcionTransporte,IDDocumentoIngreso,"
        strSQL &= " IDDetalleIngreso,FacturaOriginal,CantidadAduana,CantidadRecibida,DocumentoAlternativo,"
        strSQL &= " Importe,IVA,IEPS,Nota1,Fecha,IDUsuario,IDEstadoInterfaz,DateTime,QR)"
        strSQL &= " VALUES ("

        ' Every value, numeric ones included, is written as a quoted literal. Numbers become text
        ' through string concatenation, and text fields have their single quotes doubled.
        strSQL &= "'" & Me.IDCompania & "',"
        strSQL &= "'" & Replace(Me.IDRecepcionTransporte, "'", "''") & "',"
        strSQL &= "'" & Replace(Me.IDDocumentoIngreso, "'", "''") & "',"
        strSQL &= "'" & Me.IDDetalleIngreso & "',"
        strSQL &= "'" & Replace(Me.FacturaOriginal, "'", "''") & "',"
        strSQL &= "'" & Me.CantidadAduana & "',"
        ' A CantidadRecibida of exactly 0 is stored as NULL rather than 0: 0 gives "NULL,", while
        ' 12.5 gives "'12.5',". IIf evaluates both branches before choosing one.
        strSQL += IIf(Me.CantidadRecibida = 0, "NULL,", "'" & Me.CantidadRecibida & "',")

        ' In Visual Basic a String compared with = to Nothing is also True for the empty string,
        ' so both Nothing and "" become NULL here, and likewise for Nota1.
        strSQL += IIf(Me.Documentoalternativo = Nothing, "NULL,", "'" & Replace(Me.Documentoalternativo, "'", "''") & "',")
        strSQL &= "'" & Me.Importe & "',"
        strSQL &= "'" & Me.IVA & "',"
        strSQL &= "'" & Me.IEPS & "',"
        strSQL += IIf(Me.Nota1 = Nothing, "NULL,", "'" & Replace(Me.Nota1, "'", "''") & "',")
        ' Fecha is a String property and is inserted as given, with no date formatting.
        strSQL &= "'" & Replace(Me.Fecha, "'", "''") & "',"
        strSQL &= "'" & Replace(Me.IDUsuario, "'", "''") & "',"
        ' Every new row starts with IDEstadoInterfaz 1 and a DateTime taken from the database
        ' server's GetDate(), not from the client clock.
        strSQL &= "'" & "1" & "',"
        strSQL &= "GetDate(),"
        strSQL &= "'" & Replace(Me.QR, "'", "''") & "')"

        ' With a command assigned, the statement runs on the caller's command; this method neither
        ' commits nor rolls back.
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        ' ErrorClass is overwritten on each insert, so a caller must read it before the next
        ' Agrega.
        Me.ErrorClass = DB.ErrorStr
    End Sub

    Public Sub Agrega()
        _Agrega()
    End Sub
End Class
