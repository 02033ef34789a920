''' <summary>
''' Manages preingreso label rows, each tying a detail line of an incoming document to a folio
''' numbered in sequence per company. Agrega reserves a block of consecutive folios in one SQL
''' transaction and leaves the block's range in FolioInicial and Folio. SeleccionaProceso works the
''' other way: from a Folio and IDCompania it loads the document, detail, company and product.
''' Neither method throws on failure; each sets the inherited _Err and _ErrorStr, so callers must
''' check these after every call.
''' </summary>
Public Class Preingreso_Class
#Region "Atributos"
    Inherits ErrorGenerica_Class
    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _IDCompania As Integer
    ''' <summary>
    ''' After Agrega this holds the last folio inserted. For SeleccionaProceso it is the key that
    ''' must be set first.
    ''' </summary>
    Private _Folio As Long
    ''' <summary>
    ''' First folio of the block reserved by the last Agrega call, and the only place it is set.
    ''' </summary>
    Private _FolioInicial As Long
    Private _IDProducto As String

#End Region 'Atributos

#Region "Propiedades"

    Public Property IDDocumentoIngreso() As String
        Get
            Return (_IDDocumentoIngreso)
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property

    Public Property IDDetalleIngreso() As Integer
        Get
            Return (_IDDetalleIngreso)
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return (_IDCompania)
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property

    Public Property Folio() As Long
        Get
            Return (_Folio)
        End Get
        Set(ByVal Value As Long)
            _Folio = Value
        End Set
    End Property

    Public ReadOnly Property FolioInicial() As Long
        Get
            Return (_FolioInicial)
        End Get

    End Property

    Public Property IDProducto() As String
        Get
            Return (_IDProducto)
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
#End Region 'Propiedades

#Region "Métodos"

    Public Sub New()
        MyBase.New()

    End Sub
    ''' <summary>
    ''' Inserts _nEtiquetas rows for the current document and detail. It first reads the company's
    ''' highest folio, then runs a locked transactional batch and corrects the local folios to match
    ''' what the server actually used.
    ''' </summary>
    Private Sub _Agrega(ByRef _nEtiquetas As Integer)

        Dim _vConn
        Dim cSQL As String

        Dim _dsResultado As DataSet

        Dim _nCuantos As Integer
        _Err = False
        _ErrorStr = ""
        _vConn = TipoDB("strConnSQL")

        ' This unlocked read only gives a provisional base; the locked read inside the batch
        ' decides the real folios.
        cSQL = "SELECT ISNULL(MAX(Folio),0)Folio FROM Preingreso WHERE IDCompania=" + IDCompania.ToString
        _dsResultado = _vConn.SeleccionaDB(cSQL, "Preingreso")

        If Not _dsResultado Is Nothing Then
            If _dsResultado.Tables.Count > 0 Then
                If _dsResultado.Tables(0).Rows.Count > 0 Then
                    _Folio = _dsResultado.Tables(0).Rows(0)("Folio")
                    _FolioInicial = _Folio + 1

                    cSQL = "  BEGIN TRANSACTION BEGIN TRY "
                    ' UPDLOCK with HOLDLOCK keeps the company's folio range locked until COMMIT,
                    ' so concurrent batches for the same company wait. The inserts then use @Base
                    ' rather than the client-side _Folio.
                    cSQL += "DECLARE @Base BIGINT SELECT @Base = ISNULL(MAX(Folio),0) FROM Preingreso WITH (UPDLOCK, HOLDLOCK) WHERE IDCompania=" & IDCompania & vbCrLf
                    For _nCuantos = 1 To _nEtiquetas
                        _Folio += 1
                        cSQL += "INSERT INTO Preingreso(IDDocumentoIngreso,IDDetalleIngreso,IDCompania,Folio)"
                        ' Single quotes are doubled so that an apostrophe in IDDocumentoIngreso
                        ' stays inside the SQL literal.
                        cSQL += "VALUES('" + Replace(IDDocumentoIngreso, "'", "''") + "'," + IDDetalleIngreso.ToString + "," & IDCompania & ",@Base+" + _nCuantos.ToString + ")" + vbCrLf
                    Next

                    ' Base is returned so the client can bring its provisional folios in line with
                    ' the locked value.
                    cSQL += "      SELECT 'EXITO'As Mensaje, @Base As Base"
                    cSQL += "		COMMIT"
                    cSQL += "	END TRY"

                    cSQL += "	BEGIN CATCH"
                    ' The error is returned in the same Mensaje column, so the check after
                    ' execution treats any text other than EXITO as failure.
                    cSQL += "     SELECT ERROR_MESSAGE() As Mensaje;"
                    cSQL += "     ROLLBACK TRANSACTION"
                    cSQL += " END CATCH"
                    _dsResultado = _vConn.SeleccionaDB(cSQL, "Preingreso")

                    If Not _vConn.Err Then
                        If _dsResultado.Tables(0).Rows(0)("Mensaje") <> "EXITO" Then
                            _Err = True
                            _ErrorStr = _dsResultado.Tables(0).Rows(0)("Mensaje")
                        Else
                            Dim _nBase As Long = CLng(_dsResultado.Tables(0).Rows(0)("Base"))
                            ' Shifts by the gap between the locked base and the provisional
                            ' maximum. With a provisional max of 100 and 3 labels, _Folio is 103;
                            ' if the server base is 105, _Folio becomes 108 and FolioInicial 106.
                            _Folio += _nBase - (_FolioInicial - 1)
                            _FolioInicial = _nBase + 1
                        End If
                    Else
                        _Err = _vConn.Err
                        _ErrorStr = _vConn.ErrorStr
                    End If

                Else
                    _Err = True
                    _ErrorStr = "Error al obtener el ultimo folio"
                End If
            Else
                _Err = True
                _ErrorStr = "Error al obtener el ultimo folio"
            End If
        Else
            _Err = True
            _ErrorStr = "Error al obtener el ultimo folio"
        End If
    End Sub
    Private Sub _SeleccionaProceso()
        Dim dsAux As DataSet
        Dim dtPreingreso As DataTable

        dsAux = _SeleccionaLlave() ' Obtiene por la llave(Folio, IDCompania) el registro incluyendo el producto
        ' When the query failed, dtPreingreso is never assigned and stays Nothing, which the
        ' disposal checks below allow for.
        If Not _Err Then
            dtPreingreso = dsAux.Tables(0)
            If dtPreingreso.Rows.Count > 0 Then
                _IDDocumentoIngreso = dtPreingreso.Rows(0)("IDDocumentoIngreso")
                _IDDetalleIngreso = dtPreingreso.Rows(0)("IDDetalleIngreso")
                _IDCompania = dtPreingreso.Rows(0)("IDCompania")
                _IDProducto = dtPreingreso.Rows(0)("IDProducto")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Preingreso para el Folio " & Folio
            End If
        End If
        If Not dsAux Is Nothing Then
            dsAux.Dispose()
            dsAux = Nothing
        End If
        If Not dtPreingreso Is Nothing Then
            dtPreingreso.Dispose()
            dtPreingreso = Nothing
        End If


    End Sub
    ''' <summary>
    ''' Looks up the row by Folio and IDCompania and joins DetalleIngreso to obtain IDProducto. It
    ''' overwrites _Err and _ErrorStr with the connection's state.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim _vConn
        Dim cSQL As String
        Dim _dsResultado As DataSet

        _vConn = TipoDB("strConnSQL")

        cSQL = " SELECT P.IDDocumentoIngreso,P.IDDetalleIngreso,P.IDCompania,P.Folio,DI.IDProducto" + vbCrLf
        cSQL += " FROM Preingreso P(NOLOCK)" + vbCrLf
        cSQL += "   INNER JOIN DetalleIngreso DI(NOLOCK)ON DI.IDDocumentoIngreso=P.IDDocumentoIngreso " + vbCrLf
        cSQL += "       AND DI.IDDetalleIngreso=P.IDDetalleIngreso AND DI.IDCompania=P.IDCompania" + vbCrLf
        cSQL += " WHERE P.Folio = " & Folio.ToString & " AND P.IDCompania = " & IDCompania.ToString
        _dsResultado = _vConn.SeleccionaDB(cSQL, "Preingreso")
        _Err = _vConn.Err
        _ErrorStr = _vConn.ErrorStr
        Return (_dsResultado)
    End Function

    ''' <summary>
    ''' Returns no value; results are read from Folio, FolioInicial and the error fields after the
    ''' call.
    ''' </summary>
    Public Function Agrega(ByRef _nEtiquetas As Integer)
        _Agrega(_nEtiquetas)

    End Function

    ''' <summary>
    ''' Folio and IDCompania must be set before calling. Only the first matching row is loaded.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
#End Region 'Métodos


End Class
