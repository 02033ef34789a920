' Maps one row of the ConfiguracionProductoIngreso table, keyed by warehouse, company and product,
' onto properties, and reads and writes that row with SQL text built by string concatenation.
' Callers set the key and setting properties and then call Agrega, Modifica or Elimina. To load a
' stored row, together with the names of its linked lookup records, they call SeleccionaProceso.
' The list methods return DataSets filtered by company, warehouse or a search field, sorted by a
' checked caller order or else by the key. Every database method gets its data layer from
' TipoDB("strConnSQL") and goes through the shared Comando once one is assigned. Each then copies
' Err and ErrorStr back, so callers inspect those after every call.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Text.RegularExpressions
''' <summary>
''' One instance holds one configuration row. IDBodega, IDCompania and IDProducto together identify
''' it in every keyed statement: delete, update, key select and count. Changing any of the three
''' before such a call targets a different row.
''' </summary>
Public Class ConfiguracionProductoIngreso_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object handed to the data layer with each statement once assigned. It is typed
    ''' Object, so every call on it and on the data layer is late-bound and only checked at run
    ''' time.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Selects which of the two data-layer call forms each method uses: with Comando as the extra
    ''' argument, or without it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDCompania As Long
    ''' <summary>
    ''' IDProducto and IDEstadoCalidad are text keys and are always written inside quotes. The other
    ''' ID properties are numeric and are written unquoted.
    ''' </summary>
    Private _IDProducto As String
    Private _IDEstadoCalidad As String
    Private _IDTipoContenedor As Integer
    Private _IDNivelImpresion As Integer
    Private _IDCondicionIngreso As Integer
    Private _IDEtiqueta As Integer
    ''' <summary>
    ''' The Aplica, Solicita, Verifica and similar settings are held as strings and written quoted
    ''' into the statements exactly as given. Nothing in this class checks or limits their values.
    ''' </summary>
    Private _AplicaModuloCitas As String
    Private _AplicaModuloPatios As String
    Private _CapturaDoctoEnLinea As String
    Private _TomarIDDoctoOriginal As String
    ''' <summary>
    ''' Written unquoted as a whole number in both INSERT and UPDATE.
    ''' </summary>
    Private _PorcentajeReciboAdicional As Integer
    Private _GeneraConjuntoEnAduana As String
    Private _SolicitaEstadoCalidad As String
    Private _SolicitaTipoContenedor As String
    Private _SolicitaArmado As String
    Private _SolicitaLoteFabricante As String
    Private _SolicitaLoteProveedor As String
    Private _SolicitaFacturaOriginal As String
    Private _SolicitaFechaFactura As String
    Private _SolicitaFechaCaducidad As String
    Private _SolicitaObservacion As String
    Private _MostrarDatosVerificacion As String
    Private _VerificacionAutomatica As String
    Private _VerificaEstadoCalidad As String
    Private _VerificaLoteFabricante As String
    Private _VerificaLoteProveedor As String
    Private _VerificaLoteInterno As String
    Private _VerificaArmado As String
    Private _VerificaProducto As String
    Private _VerificaFechaCaducidad As String
    Private _UbicacionAutomatica As String
    Private _ConfirmacionAutomatica As String
    Private _PesarProducto As String
    Private _DistribucionIngreso As String
    Private _NuevoLoteArmadoCompleto As String
    Private _NuevoLoteArmadoIncompleto As String
    Private _AplicaPreVerificacion As String
    ''' <summary>
    ''' A value of 0 is written as SQL NULL, and a NULL read back becomes 0. Zero days and "no
    ''' value" therefore look the same to callers.
    ''' </summary>
    Private _DiasCaducidad As Integer
    Private _IngresoConPesos As String
    Private _VerificacionConCajas As String


#Region "Propiedades"
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning Comando is the only thing that switches on transaction routing, and
            ' nothing turns it off again. After any assignment, even of Nothing, every later
            ' statement from this instance is sent together with Comando.
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Public Property IDNivelImpresion() As Integer
        Get
            Return _IDNivelImpresion
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresion = Value
        End Set
    End Property
    Public Property IDCondicionIngreso() As Integer
        Get
            Return _IDCondicionIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDCondicionIngreso = Value
        End Set
    End Property
    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDEtiqueta = Value
        End Set
    End Property
    Public Property AplicaModuloCitas() As String
        Get
            Return _AplicaModuloCitas
        End Get
        Set(ByVal Value As String)
            _AplicaModuloCitas = Value
        End Set
    End Property
    Public Property AplicaModuloPatios() As String
        Get
            Return _AplicaModuloPatios
        End Get
        Set(ByVal Value As String)
            _AplicaModuloPatios = Value
        End Set
    End Property
    Public Property CapturaDoctoEnLinea() As String
        Get
            Return _CapturaDoctoEnLinea
        End Get
        Set(ByVal Value As String)
            _CapturaDoctoEnLinea = Value
        End Set
    End Property
    Public Property TomarIDDoctoOriginal() As String
        Get
            Return _TomarIDDoctoOriginal
        End Get
        Set(ByVal Value As String)
            _TomarIDDoctoOriginal = Value
        End Set
    End Property
    Public Property PorcentajeReciboAdicional() As Integer
        Get
            Return _PorcentajeReciboAdicional
        End Get
        Set(ByVal Value As Integer)
            _PorcentajeReciboAdicional = Value
        End Set
    End Property
    Public Property GeneraConjuntoEnAduana() As String
        Get
            Return _GeneraConjuntoEnAduana
        End Get
        Set(ByVal Value As String)
            _GeneraConjuntoEnAduana = Value
        End Set
    End Property
    Public Property SolicitaEstadoCalidad() As String
        Get
            Return _SolicitaEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _SolicitaEstadoCalidad = Value
        End Set
    End Property
    Public Property SolicitaTipoContenedor() As String
        Get
            Return _SolicitaTipoContenedor
        End Get
        Set(ByVal Value As String)
            _SolicitaTipoContenedor = Value
        End Set
    End Property
    Public Property SolicitaArmado() As String
        Get
            Return _SolicitaArmado
        End Get
        Set(ByVal Value As String)
            _SolicitaArmado = Value
        End Set
    End Property
    Public Property SolicitaLoteFabricante() As String
        Get
            Return _SolicitaLoteFabricante
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteFabricante = Value
        End Set
    End Property
    Public Property SolicitaLoteProveedor() As String
        Get
            Return _SolicitaLoteProveedor
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteProveedor = Value
        End Set
    End Property
    Public Property SolicitaFacturaOriginal() As String
        Get
            Return _SolicitaFacturaOriginal
        End Get
        Set(ByVal Value As String)
            _SolicitaFacturaOriginal = Value
        End Set
    End Property
    Public Property SolicitaFechaFactura() As String
        Get
            Return _SolicitaFechaFactura
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaFactura = Value
        End Set
    End Property
    Public Property SolicitaFechaCaducidad() As String
        Get
            Return _SolicitaFechaCaducidad
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaCaducidad = Value
        End Set
    End Property
    Public Property SolicitaObservacion() As String
        Get
            Return _SolicitaObservacion
        End Get
        Set(ByVal Value As String)
            _SolicitaObservacion = Value
        End Set
    End Property
    Public Property MostrarDatosVerificacion() As String
        Get
            Return _MostrarDatosVerificacion
        End Get
        Set(ByVal Value As String)
            _MostrarDatosVerificacion = Value
        End Set
    End Property
    Public Property VerificacionAutomatica() As String
        Get
            Return _VerificacionAutomatica
        End Get
        Set(ByVal Value As String)
            _VerificacionAutomatica = Value
        End Set
    End Property
    Public Property VerificaEstadoCalidad() As String
        Get
            Return _VerificaEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _VerificaEstadoCalidad = Value
        End Set
    End Property
    Public Property VerificaLoteFabricante() As String
        Get
            Return _VerificaLoteFabricante
        End Get
        Set(ByVal Value As String)
            _VerificaLoteFabricante = Value
        End Set
    End Property
    Public Property VerificaLoteProveedor() As String
        Get
            Return _VerificaLoteProveedor
        End Get
        Set(ByVal Value As String)
            _VerificaLoteProveedor = Value
        End Set
    End Property
    Public Property VerificaLoteInterno() As String
        Get
            Return _VerificaLoteInterno
        End Get
        Set(ByVal Value As String)
            _VerificaLoteInterno = Value
        End Set
    End Property
    Public Property VerificaArmado() As String
        Get
            Return _VerificaArmado
        End Get
        Set(ByVal Value As String)
            _VerificaArmado = Value
        End Set
    End Property
    Public Property VerificaProducto() As String
        Get
            Return _VerificaProducto
        End Get
        Set(ByVal Value As String)
            _VerificaProducto = Value
        End Set
    End Property
    Public Property VerificaFechaCaducidad() As String
        Get
            Return _VerificaFechaCaducidad
        End Get
        Set(ByVal Value As String)
            _VerificaFechaCaducidad = Value
        End Set
    End Property
    Public Property UbicacionAutomatica() As String
        Get
            Return _UbicacionAutomatica
        End Get
        Set(ByVal Value As String)
            _UbicacionAutomatica = Value
        End Set
    End Property
    Public Property ConfirmacionAutomatica() As String
        Get
            Return _ConfirmacionAutomatica
        End Get
        Set(ByVal Value As String)
            _ConfirmacionAutomatica = Value
        End Set
    End Property
    Public Property PesarProducto() As String
        Get
            Return _PesarProducto
        End Get
        Set(ByVal Value As String)
            _PesarProducto = Value
        End Set
    End Property
    Public Property DistribucionIngreso() As String
        Get
            Return _DistribucionIngreso
        End Get
        Set(ByVal Value As String)
            _DistribucionIngreso = Value
        End Set
    End Property
    Public Property NuevoLoteArmadoCompleto() As String
        Get
            Return _NuevoLoteArmadoCompleto
        End Get
        Set(ByVal Value As String)
            _NuevoLoteArmadoCompleto = Value
        End Set
    End Property
    Public Property NuevoLoteArmadoIncompleto() As String
        Get
            Return _NuevoLoteArmadoIncompleto
        End Get
        Set(ByVal Value As String)
            _NuevoLoteArmadoIncompleto = Value
        End Set
    End Property
    Public Property AplicaPreVerificacion() As String
        Get
            Return _AplicaPreVerificacion
        End Get
        Set(ByVal Value As String)
            _AplicaPreVerificacion = Value
        End Set
    End Property
    Public Property DiasCaducidad() As Integer
        Get
            Return _DiasCaducidad
        End Get
        Set(ByVal Value As Integer)
            _DiasCaducidad = Value
        End Set
    End Property
    Public Property IngresoConPesos() As String
        Get
            Return _IngresoConPesos
        End Get
        Set(ByVal Value As String)
            _IngresoConPesos = Value
        End Set
    End Property
    Public Property VerificacionConCajas() As String
        Get
            Return _VerificacionConCajas
        End Get
        Set(ByVal Value As String)
            _VerificacionConCajas = Value
        End Set
    End Property
#End Region

#Region "Propiedades de Lectura"
    ''' <summary>
    ''' Display names of the linked lookup records. Only SeleccionaProceso fills them, from the
    ''' joined key query. They have no setters, so on a new instance, or after a load that found no
    ''' row, they keep whatever they held before.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreEstadoCalidad As String
    Private _NombreTipoContenedor As String
    Private _NombreNivelImpresion As String
    Private _NombreCondicionIngreso As String
    Private _NombreEtiqueta As String
    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            NombreCompania = _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreProducto() As String
        Get
            NombreProducto = _NombreProducto
        End Get
    End Property
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            NombreEstadoCalidad = _NombreEstadoCalidad
        End Get
    End Property
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            NombreTipoContenedor = _NombreTipoContenedor
        End Get
    End Property
    Public ReadOnly Property NombreNivelImpresion() As String
        Get
            NombreNivelImpresion = _NombreNivelImpresion
        End Get
    End Property
    Public ReadOnly Property NombreCondicionIngreso() As String
        Get
            NombreCondicionIngreso = _NombreCondicionIngreso
        End Get
    End Property
    Public ReadOnly Property NombreEtiqueta() As String
        Get
            NombreEtiqueta = _NombreEtiqueta
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Doubles each single quote so a text value stays inside its SQL literal. For example,
    ''' "O'Brien" becomes O''Brien, written as 'O''Brien'. It does no trimming and no length check.
    ''' </summary>
    Private Function _TextoSQL(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' True only when both the sort field and the direction are set, the direction is ASC or DESC,
    ''' and the field holds only letters, digits, underscores, dots, brackets and commas. For
    ''' example, field "b.Nombre" with direction " desc " passes. Field "B.Nombre DESC" fails
    ''' because of the space, and the caller then uses the key order instead.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' For strings, = Nothing is also True for an empty string, so "" counts as unset. Or
        ' evaluates both sides, which does no harm here because both are plain property reads.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Return False
        End If
        ' Trimming and upper-casing apply only to this check. The ORDER BY clause later appends
        ' TipoOrdena exactly as stored, so " desc " is written with its spaces and in lower case.
        Dim tipo As String = Trim(Me.TipoOrdena).ToUpper()
        If tipo <> "ASC" And tipo <> "DESC" Then
            Return False
        End If
        ' Commas let several columns pass, but the direction is appended only once at the end.
        ' "CI.IDBodega,CI.IDProducto" with "DESC" gives ORDER BY CI.IDBodega,CI.IDProducto DESC,
        ' which sorts IDBodega ascending and only IDProducto descending.
        Return Regex.IsMatch(Trim(Me.CampoOrdena), "^[A-Za-z0-9_\.\[\],]+$")
    End Function

    ''' <summary>
    ''' Inserts one row from every property. Values match columns by position, so the column list
    ''' and the VALUES list must be kept in the same order when a column is added or moved.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSql As String

        strSql = "INSERT INTO ConfiguracionProductoIngreso (IDBodega,IDCompania,IDProducto,IDEstadoCalidad,"
        strSql &= " IDTipoContenedor,IDNivelImpresion,IDCondicionIngreso,IDEtiqueta,AplicaModuloCitas,AplicaModuloPatios,"
        strSql &= " CapturaDoctoEnLinea,TomarIDDoctoOriginal,PorcentajeReciboAdicional,GeneraConjuntoEnAduana,"
        strSql &= " SolicitaEstadoCalidad,SolicitaTipoContenedor,SolicitaArmado,SolicitaLoteFabricante,"
        strSql &= " SolicitaLoteProveedor,SolicitaFacturaOriginal,SolicitaFechaFactura,SolicitaFechaCaducidad,SolicitaObservacion,MostrarDatosVerificacion,"
        strSql &= " VerificacionAutomatica,VerificaEstadoCalidad,VerificaLoteFabricante,VerificaLoteProveedor,"
        strSql &= " VerificaLoteInterno,VerificaArmado,VerificaProducto,VerificaFechaCaducidad,UbicacionAutomatica,"
        strSql &= " ConfirmacionAutomatica,PesarProducto,DistribucionIngreso,NuevoLoteArmadoCompleto,NuevoLoteArmadoIncompleto,"
        strSql &= " AplicaPreVerificacion, DiasCaducidad,IngresoConPesos,VerificacionConCajas)"
        strSql &= " VALUES ("
        ' Each fragment closes one value and opens the next. A line ending in ",'" opens the quote
        ' for the following text value, and a line ending in "'," closes it before a numeric
        ' value. Adding a column therefore means adjusting the quote marks on the neighbouring
        ' lines as well.
        strSql &= Me.IDBodega.ToString & ","
        strSql &= Me.IDCompania.ToString & ",'"
        strSql &= _TextoSQL(Me.IDProducto) & "','"
        strSql &= _TextoSQL(Me.IDEstadoCalidad) & "',"
        strSql &= Me.IDTipoContenedor.ToString & ","
        strSql &= Me.IDNivelImpresion.ToString & ","
        strSql &= Me.IDCondicionIngreso.ToString & ","
        strSql &= Me.IDEtiqueta.ToString() & ",'"
        strSql &= _TextoSQL(Me.AplicaModuloCitas) & "','"
        strSql &= _TextoSQL(Me.AplicaModuloPatios) & "','"
        strSql &= _TextoSQL(Me.CapturaDoctoEnLinea) & "','"
        strSql &= _TextoSQL(Me.TomarIDDoctoOriginal) & "',"
        strSql &= Me.PorcentajeReciboAdicional.ToString & ",'"
        strSql &= _TextoSQL(Me.GeneraConjuntoEnAduana) & "','"
        strSql &= _TextoSQL(Me.SolicitaEstadoCalidad) & "','"
        strSql &= _TextoSQL(Me.SolicitaTipoContenedor) & "','"
        strSql &= _TextoSQL(Me.SolicitaArmado) & "','"
        strSql &= _TextoSQL(Me.SolicitaLoteFabricante) & "','"
        strSql &= _TextoSQL(Me.SolicitaLoteProveedor) & "','"
        strSql &= _TextoSQL(Me.SolicitaFacturaOriginal) & "','"
        strSql &= _TextoSQL(Me.SolicitaFechaFactura) & "','"
        strSql &= _TextoSQL(Me.SolicitaFechaCaducidad) & "','"
        strSql &= _TextoSQL(Me.SolicitaObservacion) & "','"
        strSql &= _TextoSQL(Me.MostrarDatosVerificacion) & "','"
        strSql &= _TextoSQL(Me.VerificacionAutomatica) & "','"
        strSql &= _TextoSQL(Me.VerificaEstadoCalidad) & "','"
        strSql &= _TextoSQL(Me.VerificaLoteFabricante) & "','"
        strSql &= _TextoSQL(Me.VerificaLoteProveedor) & "','"
        strSql &= _TextoSQL(Me.VerificaLoteInterno) & "','"
        strSql &= _TextoSQL(Me.VerificaArmado) & "','"
        strSql &= _TextoSQL(Me.VerificaProducto) & "','"
        strSql &= _TextoSQL(Me.VerificaFechaCaducidad) & "','"
        strSql &= _TextoSQL(Me.UbicacionAutomatica) & "','"
        strSql &= _TextoSQL(Me.ConfirmacionAutomatica) & "','"
        strSql &= _TextoSQL(Me.PesarProducto) & "','"
        strSql &= _TextoSQL(Me.DistribucionIngreso) & "','"
        strSql &= _TextoSQL(Me.NuevoLoteArmadoCompleto) & "','"
        strSql &= _TextoSQL(Me.NuevoLoteArmadoIncompleto) & "','"
        strSql &= _TextoSQL(Me.AplicaPreVerificacion) & "',"
        ' IIf evaluates both branches and returns Object, joined here with +. A DiasCaducidad of
        ' 30 appends "30,'". A value of 0 equals Nothing for an Integer, so it appends "NULL,'"
        ' and stores NULL.
        strSql += IIf(Me.DiasCaducidad = Nothing, "NULL", Me.DiasCaducidad.ToString) + ",'"
        strSql &= _TextoSQL(Me.IngresoConPesos) & "','"
        strSql &= _TextoSQL(Me.VerificacionConCajas) & "')"

        ' Same routing as in every method: with Comando once it has been assigned, otherwise a
        ' standalone execution.
        If _EsTransaccion Then
            db.EjecutaDB(strSql, Me.Comando)
        Else
            db.EjecutaDB(strSql)
        End If
        ' No exception handling here. The data layer's error flag and message are copied over
        ' whether or not the statement succeeded, so the caller must check Err after Agrega.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by the full three-part key. If no row matches, nothing is removed, and Err only
    ''' reflects what the data layer reported for the statement.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSql As String

        strSql = "DELETE FROM ConfiguracionProductoIngreso"
        strSql &= " WHERE IDBodega = " & Me.IDBodega.ToString
        strSql &= " AND IDCompania = " & Me.IDCompania.ToString
        strSql &= " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        If _EsTransaccion Then
            db.EjecutaDB(strSql, Me.Comando)
        Else
            db.EjecutaDB(strSql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row picked by the key. The key columns are only in
    ''' the WHERE clause, so Modifica cannot move a row to another warehouse, company or product.
    ''' That takes Elimina followed by Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSql As String
        strSql = "UPDATE ConfiguracionProductoIngreso SET "
        strSql &= " IDEstadoCalidad = '" & _TextoSQL(Me.IDEstadoCalidad) & "',"
        strSql &= " IDTipoContenedor = " & Me.IDTipoContenedor.ToString & ","
        strSql &= " IDNivelImpresion = " & Me.IDNivelImpresion.ToString & ","
        strSql &= " IDCondicionIngreso = " & Me.IDCondicionIngreso.ToString & ","
        strSql &= " IDEtiqueta = " & Me.IDEtiqueta.ToString() & ","
        strSql &= " AplicaModuloCitas = '" & _TextoSQL(Me.AplicaModuloCitas) & "',"
        strSql &= " AplicaModuloPatios = '" & _TextoSQL(Me.AplicaModuloPatios) & "',"
        strSql &= " CapturaDoctoEnLinea = '" & _TextoSQL(Me.CapturaDoctoEnLinea) & "',"
        strSql &= " TomarIDDoctoOriginal = '" & _TextoSQL(Me.TomarIDDoctoOriginal) & "',"
        strSql &= " PorcentajeReciboAdicional = " & Me.PorcentajeReciboAdicional.ToString & ","
        strSql &= " GeneraConjuntoEnAduana = '" & _TextoSQL(Me.GeneraConjuntoEnAduana) & "',"
        strSql &= " SolicitaEstadoCalidad = '" & _TextoSQL(Me.SolicitaEstadoCalidad) & "',"
        strSql &= " SolicitaTipoContenedor = '" & _TextoSQL(Me.SolicitaTipoContenedor) & "',"
        strSql &= " SolicitaArmado = '" & _TextoSQL(Me.SolicitaArmado) & "',"
        strSql &= " SolicitaLoteFabricante = '" & _TextoSQL(Me.SolicitaLoteFabricante) & "',"
        strSql &= " SolicitaLoteProveedor = '" & _TextoSQL(Me.SolicitaLoteProveedor) & "',"
        strSql &= " SolicitaFacturaOriginal = '" & _TextoSQL(Me.SolicitaFacturaOriginal) & "',"
        strSql &= " SolicitaFechaFactura= '" & _TextoSQL(Me.SolicitaFechaFactura) & "',"
        strSql &= " SolicitaFechaCaducidad = '" & _TextoSQL(Me.SolicitaFechaCaducidad) & "',"
        strSql &= " SolicitaObservacion = '" & _TextoSQL(Me.SolicitaObservacion) & "',"
        strSql &= " MostrarDatosVerificacion = '" & _TextoSQL(Me.MostrarDatosVerificacion) & "',"
        strSql &= " VerificacionAutomatica = '" & _TextoSQL(Me.VerificacionAutomatica) & "',"
        strSql &= " VerificaEstadoCalidad = '" & _TextoSQL(Me.VerificaEstadoCalidad) & "',"
        strSql &= " VerificaLoteFabricante = '" & _TextoSQL(Me.VerificaLoteFabricante) & "',"
        strSql &= " VerificaLoteProveedor = '" & _TextoSQL(Me.VerificaLoteProveedor) & "',"
        strSql &= " VerificaLoteInterno = '" & _TextoSQL(Me.VerificaLoteInterno) & "',"
        strSql &= " VerificaArmado = '" & _TextoSQL(Me.VerificaArmado) & "',"
        strSql &= " VerificaProducto = '" & _TextoSQL(Me.VerificaProducto) & "',"
        strSql &= " VerificaFechaCaducidad = '" & _TextoSQL(Me.VerificaFechaCaducidad) & "',"
        strSql &= " UbicacionAutomatica = '" & _TextoSQL(Me.UbicacionAutomatica) & "',"
        strSql &= " ConfirmacionAutomatica = '" & _TextoSQL(Me.ConfirmacionAutomatica) & "',"
        strSql &= " PesarProducto = '" & _TextoSQL(Me.PesarProducto) & "',"
        strSql &= " DistribucionIngreso = '" & _TextoSQL(Me.DistribucionIngreso) & "',"
        strSql &= " NuevoLoteArmadoCompleto = '" & _TextoSQL(Me.NuevoLoteArmadoCompleto) & "',"
        strSql &= " NuevoLoteArmadoIncompleto = '" & _TextoSQL(Me.NuevoLoteArmadoIncompleto) & "',"
        strSql &= " AplicaPreVerificacion = '" & _TextoSQL(Me.AplicaPreVerificacion) & "',"
        ' Same NULL rule as in the INSERT: DiasCaducidad 0 sets the column to NULL, and any other
        ' value is written as its number.
        strSql += " DiasCaducidad = " + IIf(Me.DiasCaducidad = Nothing, "NULL", Me.DiasCaducidad.ToString) + ","
        strSql &= " IngresoConPesos = '" & _TextoSQL(Me.IngresoConPesos) & "',"
        strSql &= " VerificacionConCajas = '" & _TextoSQL(Me.VerificacionConCajas) & "'"
        ' If the key matches no row, the UPDATE changes nothing. This method does not look at how
        ' many rows were affected.
        strSql &= " WHERE IDBodega = " & Me.IDBodega.ToString
        strSql &= " AND IDCompania = " & Me.IDCompania.ToString
        strSql &= " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

        If _EsTransaccion Then
            db.EjecutaDB(strSql, Me.Comando)
        Else
            db.EjecutaDB(strSql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists configurations with the names of their linked records, for all companies or for one.
    ''' Because every join is INNER, a row appears only if its warehouse–company pair exists in
    ''' BodegaCompania and each referenced product, quality state, container type, print level,
    ''' entry condition and label exists too.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, TI.Nombre AS NombreProducto, CI.IDEstadoCalidad, "
        strSQL &= " EC.Nombre AS NombreEstadoCalidad, CI.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CI.IDNivelImpresion, NI.Nombre AS NombreNivelImpresion, "
        strSQL &= " CI.IDCondicionIngreso, CoI.Nombre AS NombreCondicionIngreso, CI.IDEtiqueta, E.Nombre AS NombreEtiqueta, CI.AplicaModuloCitas, CI.AplicaModuloPatios, "
        strSQL &= " CI.CapturaDoctoEnLinea, CI.TomarIDDoctoOriginal, CI.PorcentajeReciboAdicional, CI.GeneraConjuntoEnAduana, CI.SolicitaEstadoCalidad, CI.SolicitaTipoContenedor, "
        strSQL &= " CI.SolicitaArmado, CI.SolicitaLoteFabricante, CI.SolicitaLoteProveedor, CI.SolicitaFacturaOriginal, CI.SolicitaFechaFactura, CI.SolicitaFechaCaducidad, "
        strSQL &= " CI.SolicitaObservacion, CI.MostrarDatosVerificacion, CI.VerificacionAutomatica, CI.VerificaEstadoCalidad, CI.VerificaLoteFabricante, CI.VerificaLoteProveedor, "
        strSQL &= " CI.VerificaLoteInterno, CI.VerificaArmado, CI.VerificaProducto, CI.VerificaFechaCaducidad, CI.UbicacionAutomatica, CI.ConfirmacionAutomatica, CI.PesarProducto, "
        strSQL &= " CI.DistribucionIngreso, CI.NuevoLoteArmadoCompleto, CI.NuevoLoteArmadoIncompleto, CI.AplicaPreVerificacion, CI.DiasCaducidad, CI.IngresoConPesos, "
        strSQL &= " CI.VerificacionConCajas"
        strSQL &= " FROM ConfiguracionProductoIngreso AS CI INNER JOIN"
        ' The warehouse and company names come through BodegaCompania, not straight from CI. A
        ' configuration whose pair is missing from BodegaCompania is left out even if both records
        ' exist on their own.
        strSQL &= " BodegaCompania AS BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS TI ON CI.IDProducto = TI.IDProducto INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL &= " NivelImpresionEtiqueta AS NI ON CI.IDNivelImpresion = NI.IDNivelImpresion INNER JOIN"
        strSQL &= " CondicionIngreso AS CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso INNER JOIN"
        strSQL &= " Etiqueta AS E ON CI.IDEtiqueta = E.IDEtiqueta"
        ' A condition that is always true, so each optional filter below can start with AND
        ' whether or not an earlier one was added.
        strSQL &= " WHERE 1 = 1"

        ' A Long compared with Nothing is compared with 0. IDCompania 0 returns every company,
        ' while 5 adds "AND CI.IDCompania = 5".
        If Me.IDCompania <> Nothing Then
            strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        End If

        ' Falls back to key order whenever the caller's sort is missing or fails the character and
        ' direction check.
        If Not _OrdenValido() Then
            strSQL &= " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDProducto"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso", Me.Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
        ' The DataSet is returned whatever happened, so callers check Err before reading its
        ' tables.
        Return ds

    End Function


    ''' <summary>
    ''' Same columns and joins as Selecciona, restricted to the current key. SeleccionaProceso calls
    ''' this and reads only the first row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT  CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, TI.Nombre AS NombreProducto, CI.IDEstadoCalidad, "
        strSQL &= " EC.Nombre AS NombreEstadoCalidad, CI.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CI.IDNivelImpresion, NI.Nombre AS NombreNivelImpresion, "
        strSQL &= " CI.IDCondicionIngreso, CoI.Nombre AS NombreCondicionIngreso, CI.IDEtiqueta, E.Nombre AS NombreEtiqueta, CI.AplicaModuloCitas, CI.AplicaModuloPatios, "
        strSQL &= " CI.CapturaDoctoEnLinea, CI.TomarIDDoctoOriginal, CI.PorcentajeReciboAdicional, CI.GeneraConjuntoEnAduana, CI.SolicitaEstadoCalidad, CI.SolicitaTipoContenedor, "
        strSQL &= " CI.SolicitaArmado, CI.SolicitaLoteFabricante, CI.SolicitaLoteProveedor, CI.SolicitaFacturaOriginal, CI.SolicitaFechaFactura, CI.SolicitaFechaCaducidad, "
        strSQL &= " CI.SolicitaObservacion, CI.MostrarDatosVerificacion, CI.VerificacionAutomatica, CI.VerificaEstadoCalidad, CI.VerificaLoteFabricante, CI.VerificaLoteProveedor, "
        strSQL &= " CI.VerificaLoteInterno, CI.VerificaArmado, CI.VerificaProducto, CI.VerificaFechaCaducidad, CI.UbicacionAutomatica, CI.ConfirmacionAutomatica, CI.PesarProducto, "
        strSQL &= " CI.DistribucionIngreso, CI.NuevoLoteArmadoCompleto, CI.NuevoLoteArmadoIncompleto, CI.AplicaPreVerificacion, CI.DiasCaducidad, CI.IngresoConPesos, "
        strSQL &= " CI.VerificacionConCajas"
        strSQL &= " FROM ConfiguracionProductoIngreso AS CI INNER JOIN"
        strSQL &= " BodegaCompania AS BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS TI ON CI.IDProducto = TI.IDProducto INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL &= " NivelImpresionEtiqueta AS NI ON CI.IDNivelImpresion = NI.IDNivelImpresion INNER JOIN"
        strSQL &= " CondicionIngreso AS CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso INNER JOIN"
        strSQL &= " Etiqueta AS E ON CI.IDEtiqueta = E.IDEtiqueta"
        ' All three key parts are always written, even when zero or empty. IDBodega 0 searches for
        ' warehouse 0 rather than for every warehouse.
        strSQL &= " WHERE CI.IDBodega = " & Me.IDBodega.ToString
        strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND CI.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso", Me.Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds


    End Function

    ''' <summary>
    ''' Like Selecciona, plus one optional condition chosen by CampoBusca and filled from
    ''' ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT  CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, TI.Nombre AS NombreProducto, CI.IDEstadoCalidad, "
        strSQL &= " EC.Nombre AS NombreEstadoCalidad, CI.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CI.IDNivelImpresion, NI.Nombre AS NombreNivelImpresion, "
        strSQL &= " CI.IDCondicionIngreso, CoI.Nombre AS NombreCondicionIngreso, CI.IDEtiqueta, E.Nombre AS NombreEtiqueta, CI.AplicaModuloCitas, CI.AplicaModuloPatios, "
        strSQL &= " CI.CapturaDoctoEnLinea, CI.TomarIDDoctoOriginal, CI.PorcentajeReciboAdicional, CI.GeneraConjuntoEnAduana, CI.SolicitaEstadoCalidad, CI.SolicitaTipoContenedor, "
        strSQL &= " CI.SolicitaArmado, CI.SolicitaLoteFabricante, CI.SolicitaLoteProveedor, CI.SolicitaFacturaOriginal, CI.SolicitaFechaFactura, CI.SolicitaFechaCaducidad, "
        strSQL &= " CI.SolicitaObservacion, CI.MostrarDatosVerificacion, CI.VerificacionAutomatica, CI.VerificaEstadoCalidad, CI.VerificaLoteFabricante, CI.VerificaLoteProveedor, "
        strSQL &= " CI.VerificaLoteInterno, CI.VerificaArmado, CI.VerificaProducto, CI.VerificaFechaCaducidad, CI.UbicacionAutomatica, CI.ConfirmacionAutomatica, CI.PesarProducto, "
        strSQL &= " CI.DistribucionIngreso, CI.NuevoLoteArmadoCompleto, CI.NuevoLoteArmadoIncompleto, CI.AplicaPreVerificacion, CI.DiasCaducidad, CI.IngresoConPesos, "
        strSQL &= " CI.VerificacionConCajas"
        strSQL &= " FROM ConfiguracionProductoIngreso AS CI INNER JOIN"
        strSQL &= " BodegaCompania AS BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS TI ON CI.IDProducto = TI.IDProducto INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL &= " NivelImpresionEtiqueta AS NI ON CI.IDNivelImpresion = NI.IDNivelImpresion INNER JOIN"
        strSQL &= " CondicionIngreso AS CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso INNER JOIN"
        strSQL &= " Etiqueta AS E ON CI.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " WHERE 1 = 1"

        If Me.IDCompania <> Nothing Then
            strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        End If

        ' Both forms of the search value are prepared in advance. The text form has its quotes
        ' doubled for LIKE patterns. The numeric form uses Val, which reads leading digits:
        ' "12abc" gives 12, and "abc" or "" gives 0, so a non-numeric ID search looks for ID 0.
        Dim valorTexto As String = Replace(Me.ValorBusca, "'", "''")
        Dim valorNumero As String = Val(Me.ValorBusca).ToString

        ' A CampoBusca that matches none of these cases adds no condition, and the result equals
        ' Selecciona with the same company and sort settings.
        Select Case Me.CampoBusca
            Case "IDBodega"
                strSQL &= " AND CI.IDBodega = " & valorNumero
            Case "Bodega"
                ' Name searches are prefix matches. "Cen" becomes LIKE 'Cen%'. A % or _ typed by
                ' the user acts as a LIKE wildcard, since only quotes are changed.
                strSQL &= " AND B.Nombre LIKE '" & valorTexto & "%'"
            Case "IDCompania"
                ' This condition is joined with AND to the IDCompania filter above. If both are
                ' set to different companies, for example 3 and 5, the result is empty.
                strSQL &= " AND CI.IDCompania = " & valorNumero
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & valorTexto & "%'"
            Case "IDProducto"
                ' IDProducto is also matched as a prefix, so "AB" finds AB, AB1, ABX and so on,
                ' not just an exact product.
                strSQL &= " AND CI.IDProducto LIKE '" & valorTexto & "%'"
            Case "Producto"
                strSQL &= " AND TI.Nombre LIKE '" & valorTexto & "%'"
            Case "IDEstadoCalidad"
                strSQL &= " AND CI.IDEstadoCalidad LIKE '" & valorTexto & "%'"
            Case "EstadoCalidad"
                strSQL &= " AND EC.Nombre LIKE '" & valorTexto & "%'"
        End Select

        If Not _OrdenValido() Then
            strSQL &= " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDProducto"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso", Me.Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds

    End Function


    ''' <summary>
    ''' Loads the row for the current key into this instance. It runs the key query, copies the
    ''' first row's columns into the properties and its joined names into the read-only name fields,
    ''' and sets Err when no row is found.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dts As DataTable
        Dim ds As DataSet
        ds = _SeleccionaLlave()
        ' When the query reports an error, no property is changed and Err and ErrorStr keep the
        ' data layer's values.
        If Not _Err Then
            dts = ds.Tables(0)

            If dts.Rows.Count > 0 Then
                ' Each assignment converts the row's Object value implicitly to the property's
                ' type. The key properties are rewritten with the values read back from the row.
                Me.IDBodega = dts.Rows(0)("IDBodega")
                _NombreBodega = dts.Rows(0)("NombreBodega")

                Me.IDCompania = dts.Rows(0)("IDCompania")
                _NombreCompania = dts.Rows(0)("NombreCompania")

                Me.IDProducto = dts.Rows(0)("IDProducto")
                _NombreProducto = dts.Rows(0)("NombreProducto")

                Me.IDEstadoCalidad = dts.Rows(0)("IDEstadoCalidad")
                _NombreEstadoCalidad = dts.Rows(0)("NombreEstadoCalidad")

                Me.IDTipoContenedor = dts.Rows(0)("IDTipoContenedor")
                _NombreTipoContenedor = dts.Rows(0)("NombreTipoContenedor")

                Me.IDNivelImpresion = dts.Rows(0)("IDNivelImpresion")
                _NombreNivelImpresion = dts.Rows(0)("NombreNivelImpresion")

                Me.IDCondicionIngreso = dts.Rows(0)("IDCondicionIngreso")
                _NombreCondicionIngreso = dts.Rows(0)("NombreCondicionIngreso")

                Me.IDEtiqueta = dts.Rows(0)("IDEtiqueta")
                _NombreEtiqueta = dts.Rows(0)("NombreEtiqueta")

                Me.AplicaModuloCitas = dts.Rows(0)("AplicaModuloCitas")

                Me.AplicaModuloPatios = dts.Rows(0)("AplicaModuloPatios")

                Me.CapturaDoctoEnLinea = dts.Rows(0)("CapturaDoctoEnLinea")

                Me.TomarIDDoctoOriginal = dts.Rows(0)("TomarIDDoctoOriginal")

                Me.PorcentajeReciboAdicional = dts.Rows(0)("PorcentajeReciboAdicional")

                Me.GeneraConjuntoEnAduana = dts.Rows(0)("GeneraConjuntoEnAduana")

                Me.SolicitaEstadoCalidad = dts.Rows(0)("SolicitaEstadoCalidad")

                Me.SolicitaTipoContenedor = dts.Rows(0)("SolicitaTipoContenedor")

                Me.SolicitaArmado = dts.Rows(0)("SolicitaArmado")

                Me.SolicitaLoteFabricante = dts.Rows(0)("SolicitaLoteFabricante")

                Me.SolicitaLoteProveedor = dts.Rows(0)("SolicitaLoteProveedor")

                Me.SolicitaFacturaOriginal = dts.Rows(0)("SolicitaFacturaOriginal")

                Me.SolicitaFechaFactura = dts.Rows(0)("SolicitaFechaFactura")

                Me.SolicitaFechaCaducidad = dts.Rows(0)("SolicitaFechaCaducidad")

                Me.SolicitaObservacion = dts.Rows(0)("SolicitaObservacion")

                Me.MostrarDatosVerificacion = dts.Rows(0)("MostrarDatosVerificacion")

                Me.VerificacionAutomatica = dts.Rows(0)("VerificacionAutomatica")

                Me.VerificaEstadoCalidad = dts.Rows(0)("VerificaEstadoCalidad")

                Me.VerificaLoteFabricante = dts.Rows(0)("VerificaLoteFabricante")

                Me.VerificaLoteProveedor = dts.Rows(0)("VerificaLoteProveedor")

                Me.VerificaLoteInterno = dts.Rows(0)("VerificaLoteInterno")

                Me.VerificaArmado = dts.Rows(0)("VerificaArmado")

                Me.VerificaProducto = dts.Rows(0)("VerificaProducto")

                Me.VerificaFechaCaducidad = dts.Rows(0)("VerificaFechaCaducidad")

                Me.UbicacionAutomatica = dts.Rows(0)("UbicacionAutomatica")

                Me.ConfirmacionAutomatica = dts.Rows(0)("ConfirmacionAutomatica")

                Me.PesarProducto = dts.Rows(0)("PesarProducto")

                Me.DistribucionIngreso = dts.Rows(0)("DistribucionIngreso")

                Me.NuevoLoteArmadoCompleto = dts.Rows(0)("NuevoLoteArmadoCompleto")

                Me.NuevoLoteArmadoIncompleto = dts.Rows(0)("NuevoLoteArmadoIncompleto")

                Me.AplicaPreVerificacion = dts.Rows(0)("AplicaPreVerificacion")

                ' A NULL column gives Nothing, which becomes 0 in the Integer property. This
                ' matches the write side, where 0 is stored as NULL.
                Me.DiasCaducidad = IIf(dts.Rows(0).IsNull("DiasCaducidad"), Nothing, dts.Rows(0)("DiasCaducidad"))

                Me.IngresoConPesos = dts.Rows(0)("IngresoConPesos")

                Me.VerificacionConCajas = dts.Rows(0)("VerificacionConCajas")

            Else

                ' No matching row: Err becomes True and the message ends with the key values
                ' separated by commas, for example "1,5,ABC". A row hidden by one of the INNER
                ' JOINs also ends up here, although CuentaPorCondicion would still count it.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionProductoIngreso para el IDBodega,IDCompania,IDProducto "
                _ErrorStr &= Me.IDBodega.ToString & "," & Me.IDCompania.ToString & "," & Me.IDProducto
            End If
        End If
        ' Frees the DataSet and the table taken from it on every path, whether the load succeeded,
        ' found nothing or failed.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dts IsNot Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Lists configurations filtered by warehouse and company, each only when nonzero. IDBodega 2
    ''' with IDCompania 0 returns every company's rows for warehouse 2, and both at 0 return
    ''' everything the joins allow.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim db As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT  CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS NombreCompania, CI.IDProducto, TI.Nombre AS NombreProducto, CI.IDEstadoCalidad, "
        strSQL &= " EC.Nombre AS NombreEstadoCalidad, CI.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CI.IDNivelImpresion, NI.Nombre AS NombreNivelImpresion, "
        strSQL &= " CI.IDCondicionIngreso, CoI.Nombre AS NombreCondicionIngreso, CI.IDEtiqueta, E.Nombre AS NombreEtiqueta, CI.AplicaModuloCitas, CI.AplicaModuloPatios, "
        strSQL &= " CI.CapturaDoctoEnLinea, CI.TomarIDDoctoOriginal, CI.PorcentajeReciboAdicional, CI.GeneraConjuntoEnAduana, CI.SolicitaEstadoCalidad, CI.SolicitaTipoContenedor, "
        strSQL &= " CI.SolicitaArmado, CI.SolicitaLoteFabricante, CI.SolicitaLoteProveedor, CI.SolicitaFacturaOriginal, CI.SolicitaFechaFactura, CI.SolicitaFechaCaducidad, "
        strSQL &= " CI.SolicitaObservacion, CI.MostrarDatosVerificacion, CI.VerificacionAutomatica, CI.VerificaEstadoCalidad, CI.VerificaLoteFabricante, CI.VerificaLoteProveedor, "
        strSQL &= " CI.VerificaLoteInterno, CI.VerificaArmado, CI.VerificaProducto, CI.VerificaFechaCaducidad, CI.UbicacionAutomatica, CI.ConfirmacionAutomatica, CI.PesarProducto, "
        strSQL &= " CI.DistribucionIngreso, CI.NuevoLoteArmadoCompleto, CI.NuevoLoteArmadoIncompleto, CI.AplicaPreVerificacion, CI.DiasCaducidad, CI.IngresoConPesos, "
        strSQL &= " CI.VerificacionConCajas"
        strSQL &= " FROM ConfiguracionProductoIngreso AS CI INNER JOIN"
        strSQL &= " BodegaCompania AS BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS TI ON CI.IDProducto = TI.IDProducto INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " TipoContenedor AS TC ON CI.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL &= " NivelImpresionEtiqueta AS NI ON CI.IDNivelImpresion = NI.IDNivelImpresion INNER JOIN"
        strSQL &= " CondicionIngreso AS CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso INNER JOIN"
        strSQL &= " Etiqueta AS E ON CI.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " WHERE 1 = 1"

        If IDBodega <> Nothing Then
            strSQL &= " AND CI.IDBodega = " & IDBodega.ToString
        End If
        If Me.IDCompania <> Nothing Then
            strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        End If

        If Not _OrdenValido() Then
            strSQL &= " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDProducto"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso", Me.Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "ConfiguracionProductoIngreso")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds

    End Function

    ''' <summary>
    ''' Counts rows with the current key directly on the table, without joins. It can therefore find
    ''' a row that SeleccionaLlave hides because a linked lookup row is missing.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL &= " FROM ConfiguracionProductoIngreso"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDProducto = '" & _TextoSQL(IDProducto) & "'"
        Return strSQL
    End Function

    ''' <summary>
    ''' OpcionCuenta has a single member, CuentaPorLlave, and this Select maps it to its SQL
    ''' builder.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                strSQL = _CreaCadenaCuentaPorLlave()
        End Select
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the number of rows found, or 0 when nothing came back or the query failed. Err and
    ''' ErrorStr are copied from the data layer after the query, on success as well as on failure.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim strSql As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim db As Object
        Dim regs As Integer = 0

        db = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()

        ' The count query is chosen by the option. For CuentaPorLlave it uses the three key
        ' properties as they stand at call time.
        strSql = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSql, "ConfiguracionProductoIngreso", Me.Comando)
        Else
            ds = db.SeleccionaDB(strSql, "ConfiguracionProductoIngreso")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
        ' db.err and db.Err name the same member, because Visual Basic names are case-insensitive.
        If Not db.err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' A NULL count gives Nothing, which becomes 0 in the Integer regs. The Integer is
                ' widened to Double on return.
                regs = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0)("nRegistros"))
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If
        ' Disposed here in every case, so callers receive only the number and never the DataSet.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        Return regs
    End Function

    ''' <summary>
    ''' The public members below only pass control to the private methods of the same name and add
    ''' no checks of their own.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    ''' <summary>
    ''' Filtered by IDCompania when nonzero and sorted by CampoOrdena and TipoOrdena when they pass
    ''' the order check.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Set IDBodega, IDCompania and IDProducto first. Afterwards check Err, which is True both when
    ''' the query fails and when no row is found.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Offers six search keys as one comma-separated list. SeleccionaBusca also accepts
    ''' "IDCompania" and "Compania", but those two are not offered here.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDProducto,Producto,IDEstadoCalidad,EstadoCalidad", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Selects the count query used by CuentaPorCondicion. Its only member counts by the three-part
    ''' key.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' Holds the same six search names, in the same order, as the list given to ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDProducto
        Producto
        IDEstadoCalidad
        EstadoCalidad
    End Enum

    ''' <summary>
    ''' Returns the row count for the chosen option. For CuentaPorLlave this is, for example, 1 when
    ''' the current key exists and 0 when it does not. Because a failed query also returns 0, check
    ''' Err to tell the two cases apart.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
