''' <summary>
''' Holds one distribution line of an incoming document (document, detail, destination, warehouse,
''' lots and quantities) and stores it in the DistribucionIngreso table. Agrega hands off to
''' _Agrega, which builds an INSERT statement as text and runs it through DBNew_ClassWS. The
''' database object's Err and ErrorStr are then copied into the inherited error fields, so callers
''' check those after the call. ValidaDestino checks a list of these lines against the Destino table
''' and returns a message naming destinations that are not found.
''' </summary>
Public Class DistribucionIngresoImport_Class
    Inherits LORSANIX.ErrorGenerica_Class

    Private _IDDocumentoIngreso As String
    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
        End Set
    End Property

    Private _IDDetalleIngreso As Integer
    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal value As Integer)
            _IDDetalleIngreso = value
        End Set
    End Property

    Private _IDDestino As String
    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal value As String)
            _IDDestino = value
        End Set
    End Property

    Private _IDBodega As Integer
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Integer)
            _IDBodega = value
        End Set
    End Property

    Private _LoteFabricante As String
    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal value As String)
            _LoteFabricante = value
        End Set
    End Property

    Private _LoteProveedor As String
    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal value As String)
            _LoteProveedor = value
        End Set
    End Property

    Private _CantidadPedida As Double
    Public Property CantidadPedida() As Double
        Get
            Return _CantidadPedida
        End Get
        Set(ByVal value As Double)
            _CantidadPedida = value
        End Set
    End Property

    Private _CantidadRecibida As Double
    Public Property CantidadRecibida() As Double
        Get
            Return _CantidadRecibida
        End Get
        Set(ByVal value As Double)
            _CantidadRecibida = value
        End Set
    End Property

    Private _CantidadAduana As Double
    Public Property CantidadAduana() As Double
        Get
            Return _CantidadAduana
        End Get
        Set(ByVal value As Double)
            _CantidadAduana = value
        End Set
    End Property

    Private _IDEstadoInterfaz As Integer
    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal value As Integer)
            _IDEstadoInterfaz = value
        End Set
    End Property

    Private _FechaHora As Date
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal value As Date)
            _FechaHora = value
        End Set
    End Property

    Private Sub _Agrega()
        Dim bd As New DBNew_ClassWS
        Dim query As String
        ' The column order here must match the order in which values are appended below.
        ' IDEstadoInterfaz and FechaHora are not among the columns.
        query = "INSERT INTO DistribucionIngreso(IDDocumentoIngreso,IDDetalleIngreso,IDDestino,IDBodega,LoteFabricante,"
        query = query & " LoteProveedor,CantidadPedida ,CantidadRecibida,CantidadAduana) values('"
        'Codigo De El detalle ingreso
        query = query & Replace(Me.IDDocumentoIngreso, "'", "''") & "',"
        'ID detalle ingreso
        query = query & Me.IDDetalleIngreso & ",'"
        'ID Destino
        query = query & Replace(Me.IDDestino, "'", "''") & "',"
        'Id Bodega
        query = query & Me.IDBodega & ","
        ' In VB a String compared with = Nothing is also true for "", so both an empty lot and an
        ' unset lot are stored as SQL NULL. Single quotes are doubled so the value stays inside
        ' its SQL literal.
        query = query + ((IIf((Me.LoteFabricante = Nothing), "NULL", "'" & Replace(Me.LoteFabricante, "'", "''") & "'")) & ",")
        query = query + ((IIf((Me.LoteProveedor = Nothing), "NULL", "'" & Replace(Me.LoteProveedor, "'", "''") & "'")) & ",")
        ' Invariant culture always writes a period as the decimal separator. For example, 12.5
        ' becomes "12.5" rather than "12,5", which the statement would read as two separate
        ' values.
        query = query & Me.CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        ' A received or customs quantity of 0 is written as NULL, unlike CantidadPedida, so a
        ' stored zero and a missing value can't be told apart.
        query = query + ((IIf((Me.CantidadRecibida = 0), "NULL", Me.CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture))) & ",")
        query = query & ((IIf((Me.CantidadAduana = 0), "NULL", Me.CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture))))
        query = query & ")"
        bd.EjecutaQuery(query)
        ' Query failures are not raised here; they only appear through these inherited fields.
        Me._Err = bd.Err
        Me._ErrorStr = bd.ErrorStr
        bd = Nothing
    End Sub

    ''' <summary>
    ''' Reads only the list passed in, not this instance's own fields, and runs one lookup query per
    ''' element.
    ''' </summary>
    Public Function ValidaDestino(ByVal lista As List(Of DistribucionIngresoImport_Class)) As String
        Dim bd As New DBNew_ClassWS
        Dim query As String
        Dim i As Integer
        Dim errorStr As String = ""

        For i = 0 To lista.Count - 1
            query = "SELECT IDDestino FROM Destino where IDDestino='" & Replace(lista(i).IDDestino, "'", "''") & "'"
            bd.ObtienePrimerUltimoDato(query)

            ' A destination counts as missing when the lookup returns no first value.
            If bd.PrimerValorConsulta = Nothing Then
                ' The heading is added only before the first missing id. Each id is followed by a
                ' comma, so missing "A" and "B" give " El destino no existe A,B,". An empty list,
                ' or one where every destination is found, returns "".
                If errorStr = "" Then
                    errorStr = " El destino no existe "
                End If
                errorStr = errorStr + lista(i).IDDestino + ","
            End If
        Next

        Return errorStr
    End Function

    ''' <summary>
    ''' Public entry point. Check Err and ErrorStr afterwards to learn whether the insert failed.
    ''' </summary>
    Public Sub Agrega()
        Me._Agrega()
    End Sub
End Class
