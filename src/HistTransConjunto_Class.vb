' Records and reads the transaction history of one conjunto in the HistTransConjunto table,
' building each SQL statement as text from this object's properties and from members such as
' IDConjunto, IDBodega and IDProducto that it reads without declaring. A caller sets the key and
' data properties, then one private routine inserts a row, deletes one row by its four-part key,
' deletes every row of a conjunto, or selects the conjunto's rows joined with transaction type,
' product and location data. Assigning Comando switches all four routines to run through that
' shared command. Every routine then copies the helper's Err and ErrorStr into _Err and _ErrorStr
' for the caller to check. Option Strict Off is what allows the late-bound calls on the Object
' returned by TipoDB and lets IIf mix strings and numbers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Partial Public Class HistTransConjunto_Class
    Inherits ConjuntoGenerica_Class

    ''' <summary>
    ''' Command object shared with a caller's transaction; it is passed as the extra argument to
    ''' EjecutaDB and SeleccionaDB only while _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and only the Comando setter changes it, to True; nothing here sets it back, so
    ''' once a command is assigned every later call on this instance runs through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Together with IDConjunto, IDUsuario and IDTipoTransaccion, forms the key that _Elimina
    ''' matches to remove a single history row.
    ''' </summary>
    Private _FechaHora As Date
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Integer
    Private _IDSubdetalleSalida As Integer
    Private _IDRol As Integer
    Private _IDEquipo As Integer

    ''' <summary>
    ''' Display names from lookup tables, exposed only through read-only properties.
    ''' </summary>
    Private _NombreTipoTransaccion As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreTipoContenedor As String
    Private _NombreEstadoCalidad As String
    Private _NombreUnidadMedida As String
    Private _NombreRol As String
    Private _NombreEquipo As String
    Private _NombreDestino As String

    ''' <summary>
    ''' Location capacity, held as Double but handed out as Integer by the Capacidad property.
    ''' </summary>
    Private _Capacidad As Double
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer

    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime

    Private _IDTipoIngreso As Integer
    Private _IDTipoSalida As Integer
    Private _IDEstadoUsuario As Integer
    Private _IDUsuarioFirmado As String
    Private _IDOrigen As String
    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer
    Private _IDLineaVenta As Integer

    Private _Peso As Double
    Private _Volumen As Double

    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Integer

    Private _FechaInicial As Date
    Private _FechaFinal As Date

    Private _TipoConsulta As Integer

    Public Overloads Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Public Property IDTipoTransaccion() As Integer
        Get
            IDTipoTransaccion = _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property IDDocumentoSalida() As String
        Get
            IDDocumentoSalida = _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property

    Public Property IDDetalleSalida() As Integer
        Get
            IDDetalleSalida = _IDDetalleSalida
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleSalida = Value
        End Set
    End Property

    Public Property IDSubdetalleSalida() As Integer
        Get
            IDSubdetalleSalida = _IDSubdetalleSalida
        End Get
        Set(ByVal Value As Integer)
            _IDSubdetalleSalida = Value
        End Set
    End Property

    Public Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property

    Public Property IDEquipo() As Integer
        Get
            IDEquipo = _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property

    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            NombreTipoTransaccion = _NombreTipoTransaccion
        End Get
    End Property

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

    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            NombreTipoContenedor = _NombreTipoContenedor
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            NombreEstadoCalidad = _NombreEstadoCalidad
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            NombreProducto = _NombreProducto
        End Get
    End Property

    Public ReadOnly Property NombreUnidadMedida() As String
        Get
            NombreUnidadMedida = _NombreUnidadMedida
        End Get
    End Property

    Public ReadOnly Property NombreRol() As String
        Get
            NombreRol = _NombreRol
        End Get
    End Property

    Public ReadOnly Property NombreEquipo() As String
        Get
            NombreEquipo = _NombreEquipo
        End Get
    End Property

    Public ReadOnly Property NombreDestino() As String
        Get
            NombreDestino = _NombreDestino
        End Get
    End Property

    Public ReadOnly Property Capacidad() As Integer
        Get
            ' CInt rounds to the nearest integer and sends ties to the even value, so 2.5 reads as
            ' 2 and 3.5 as 4; a value outside the Integer range raises OverflowException.
            Capacidad = CInt(_Capacidad)
        End Get
    End Property

    Public ReadOnly Property IDNave() As Integer
        Get
            IDNave = _IDNave
        End Get
    End Property

    Public ReadOnly Property IDArea() As Integer
        Get
            IDArea = _IDArea
        End Get
    End Property

    Public ReadOnly Property IDSector() As Integer
        Get
            IDSector = _IDSector
        End Get
    End Property

    Public Property IDPasillo() As String
        Get
            IDPasillo = _IDPasillo
        End Get
        Set(ByVal Value As String)
            _IDPasillo = Value
        End Set
    End Property

    Public Property IDLado() As Integer
        Get
            IDLado = _IDLado
        End Get
        Set(ByVal Value As Integer)
            _IDLado = Value
        End Set
    End Property

    Public ReadOnly Property PosX() As Integer
        Get
            PosX = _PosX
        End Get
    End Property

    Public ReadOnly Property PosY() As Integer
        Get
            PosY = _PosY
        End Get
    End Property

    Public Property FechaHoraInicial() As DateTime
        Get
            FechaHoraInicial = _FechaHoraInicial
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As DateTime
        Get
            FechaHoraFinal = _FechaHoraFinal
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraFinal = Value
        End Set
    End Property

    Public Property IDTipoIngreso() As Integer
        Get
            IDTipoIngreso = _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property

    Public Property IDTipoSalida() As Integer
        Get
            IDTipoSalida = _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property

    Public Property IDEstadoUsuario() As Integer
        Get
            IDEstadoUsuario = _IDEstadoUsuario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoUsuario = Value
        End Set
    End Property

    Public Property IDUsuarioFirmado() As String
        Get
            IDUsuarioFirmado = _IDUsuarioFirmado
        End Get
        Set(ByVal Value As String)
            _IDUsuarioFirmado = Value
        End Set
    End Property

    Public Property IDOrigen() As String
        Get
            IDOrigen = _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property

    Public Property IDTipoProducto() As Integer
        Get
            IDTipoProducto = _IDTipoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property

    Public Property IDDivisionProducto() As Integer
        Get
            IDDivisionProducto = _IDDivisionProducto
        End Get
        Set(ByVal Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property

    Public Property IDGrupoProducto() As Integer
        Get
            IDGrupoProducto = _IDGrupoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property

    Public Property IDFamiliaProducto() As Integer
        Get
            IDFamiliaProducto = _IDFamiliaProducto
        End Get
        Set(ByVal Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property

    Public Property IDLineaVenta() As Integer
        Get
            IDLineaVenta = _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Public ReadOnly Property Peso() As Double
        Get
            ' Rounded on each read to nDECIMALES places, while _Peso itself keeps full precision;
            ' Volumen below works the same way.
            Peso = Math.Round(_Peso, nDECIMALES)
        End Get
    End Property

    Public ReadOnly Property Volumen() As Double
        Get
            Volumen = Math.Round(_Volumen, nDECIMALES)
        End Get
    End Property

    Public Property IDEmbarque() As String
        Get
            IDEmbarque = _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Integer
        Get
            IDDetalleEmbarque = _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    Public Property FechaInicial As Date
        Get
            FechaInicial = _FechaInicial
        End Get
        Set(value As Date)
            _FechaInicial = value
        End Set
    End Property

    Public Property FechaFinal As Date
        Get
            FechaFinal = _FechaFinal
        End Get
        Set(value As Date)
            _FechaFinal = value
        End Set
    End Property

    Public WriteOnly Property TipoConsulta As Integer
        Set(value As Integer)
            _TipoConsulta = value
        End Set
    End Property

    Private Sub _Agrega()

        ' TipoDB returns a late-bound helper for the named connection, so EjecutaDB, Err and
        ' ErrorStr are resolved only at run time.
        Dim cmd As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' The list names 37 columns, and the VALUES fragments below supply them in exactly this
        ' order, so adding a column means editing both lists at the same position.
        strSQL = "INSERT INTO HistTransConjunto(IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega,"
        strSQL = strSQL & " IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso, IDDetalleIngreso, IDDocumentoMovimientoInterno,"
        strSQL = strSQL & " IDDocumentoSalida, IDDetalleSalida, IDSubdetalleSalida, IDEstadoCalidad, IDProducto,"
        strSQL = strSQL & " IDUnidadMedida, IDUbicacion, IDRol, IDEquipo, IDDestino, ConjuntoOrigen, EtiquetaMaestra, Posicion, LoteInterno, LoteFabricante, LoteProveedor,FacturaOriginal,"
        strSQL = strSQL & " CajaXConjunto, UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, Observacion, Nota1, Nota2, Precio)"

        ' Each string value is embedded as a literal with its single quotes doubled, so ab'c is
        ' written as 'ab''c'.
        strSQL = strSQL & " VALUES('" & Replace(IDConjunto, "'", "''") & "'," & FormateaFechaHora(FechaHora) & ",'"
        strSQL = strSQL & Replace(IDUsuario, "'", "''") & "'," & IDTipoTransaccion.ToString & "," & IDBodega.ToString & ","

        ' The trailing quote opens the IDContenedor literal that the next line closes; quotes are
        ' split across fragments like this in several places, so editing one fragment means
        ' checking its neighbour.
        strSQL = strSQL & IDCompania.ToString & "," & IDTipoContenedor.ToString & ",'"
        strSQL = strSQL & Replace(IDContenedor, "'", "''") & "','" & Replace(IDDocumentoIngreso, "'", "''") & "'," & IDDetalleIngreso.ToString & ","

        ' With Option Strict Off, comparing a String with Nothing is also true for an empty
        ' string, so both Nothing and "" are written as NULL. IIf evaluates both branches before
        ' choosing, so Replace runs even when NULL is chosen.
        strSQL = strSQL & IIf(IDDocumentoMovimientoInterno = Nothing, "NULL", "'" & Replace(IDDocumentoMovimientoInterno, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(IDDocumentoSalida = Nothing, "NULL", "'" & Replace(IDDocumentoSalida, "'", "''") & "'") & ","
        ' For Integer properties, = Nothing compares with 0, so a detail number of 0 is stored as
        ' NULL and 7 is stored as 7.
        strSQL = strSQL & IIf(IDDetalleSalida = Nothing, "NULL", IDDetalleSalida) & ","
        ' The trailing quote opens the IDEstadoCalidad literal, which is always quoted and never
        ' NULL.
        strSQL = strSQL & IIf(IDSubdetalleSalida = Nothing, "NULL", IDSubdetalleSalida) & ",'"

        strSQL = strSQL & Replace(IDEstadoCalidad, "'", "''") & "',"
        strSQL = strSQL & IIf(IDProducto = Nothing, "NULL", "'" & Replace(IDProducto, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(IDUnidadMedida = Nothing, "NULL", "'" & Replace(IDUnidadMedida, "'", "''") & "'") & ","
        ' The same zero test applies: IDUbicacion 0 writes NULL, so the LEFT OUTER JOIN in
        ' _Selecciona finds no Ubicacion row and returns empty location columns for that entry.
        strSQL = strSQL & IIf(IDUbicacion = Nothing, "NULL", IDUbicacion.ToString) & ","

        strSQL = strSQL & IIf(IDRol = Nothing, "NULL", IDRol.ToString) & ","
        strSQL = strSQL & IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        strSQL = strSQL & IIf(IDDestino = Nothing, "NULL", "'" & Replace(IDDestino, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(ConjuntoOrigen = Nothing, "NULL", "'" & Replace(ConjuntoOrigen, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(EtiquetaMaestra = Nothing, "NULL", "'" & Replace(EtiquetaMaestra, "'", "''") & "'") & ","

        ' Posicion, LoteInterno, CajaXConjunto, UnidadXCaja and Cantidad have no NULL branch; an
        ' empty LoteInterno is written as ''.
        strSQL = strSQL & Posicion.ToString & ",'"
        strSQL = strSQL & Replace(LoteInterno, "'", "''") & "',"
        strSQL = strSQL & IIf(LoteFabricante = Nothing, "NULL", "'" & Replace(LoteFabricante, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(LoteProveedor = Nothing, "NULL", "'" & Replace(LoteProveedor, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(FacturaOriginal = Nothing, "NULL", "'" & Replace(FacturaOriginal, "'", "''") & "'") & ","

        strSQL = strSQL & CajaXConjunto.ToString & ","
        strSQL = strSQL & UnidadXCaja.ToString & ","
        strSQL = strSQL & Cantidad.ToString & ","

        ' A Date equal to Nothing is DateTime.MinValue, so an unset FechaReanalisis becomes NULL.
        ' FechaCaducidad has no such test and is always formatted. Both go through FormateaFecha,
        ' whereas FechaHora uses FormateaFechaHora.
        strSQL = strSQL & IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) & ","
        strSQL = strSQL & FormateaFecha(FechaCaducidad) & ","
        strSQL = strSQL & IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'") & ","
        ' Precio is the only numeric value wrapped in quotes, and a zero price is written as NULL.
        strSQL = strSQL & IIf(Precio = Nothing, "NULL", "'" & Precio & "'") & ")"

        ' When a command was assigned, the insert runs through it and joins that transaction;
        ' otherwise the helper runs it on its own.
        If _EsTransaccion Then
            cmd.EjecutaDB(strSQL, Comando)
        Else
            cmd.EjecutaDB(strSQL)
        End If

        ' Failures are not thrown here; the helper's status is copied into _Err and _ErrorStr,
        ' overwriting the result of any earlier call.
        _Err = cmd.Err
        _ErrorStr = cmd.ErrorStr

    End Sub


    ''' <summary>
    ''' Removes one history entry by matching all four key columns. FechaHora is formatted with the
    ''' same FormateaFechaHora used in _Agrega, so the equality can match the stored row.
    ''' </summary>
    Private Sub _Elimina()

        Dim cmd As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM HistTransConjunto"
        strSQL = strSQL & " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        strSQL = strSQL & " AND FechaHora = " & FormateaFechaHora(FechaHora)
        strSQL = strSQL & " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL = strSQL & " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            cmd.EjecutaDB(strSQL, Comando)
        Else
            cmd.EjecutaDB(strSQL)
        End If

        _Err = cmd.Err
        _ErrorStr = cmd.ErrorStr

    End Sub

    ''' <summary>
    ''' Removes every history row of the conjunto, whatever its date, user or transaction type.
    ''' </summary>
    Private Sub _EliminaXConjunto()

        Dim cmd As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM HistTransConjunto"
        strSQL = strSQL & " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then
            cmd.EjecutaDB(strSQL, Comando)
        Else
            cmd.EjecutaDB(strSQL)
        End If

        _Err = cmd.Err
        _ErrorStr = cmd.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns the conjunto's history as a DataSet whose table is named HistTransConjunto, adding
    ''' the transaction type name, product name and location coordinates and capacity to each row.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim cmd As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim datos As DataSet

        strSQL = "SELECT HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, HTC.IDCompania, "
        strSQL = strSQL & " HTC.IDTipoContenedor, HTC.IDContenedor, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, HTC.IDDocumentoSalida, "
        strSQL = strSQL & " HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, "
        strSQL = strSQL & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, "
        strSQL = strSQL & " HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, "
        strSQL = strSQL & " HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, HTC.Nota1, HTC.Nota2"
        ' The INNER JOINs leave out any row whose IDProducto is NULL (written when it was empty)
        ' or whose type has no TipoTransaccion match. The LEFT OUTER JOIN to Ubicacion keeps rows
        ' without a location, with their U columns null.
        strSQL = strSQL & " FROM HistTransConjunto AS HTC INNER JOIN"
        strSQL = strSQL & " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion"

        strSQL = strSQL & " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

        ' Or and OrElse share precedence and evaluate left to right, so the default order applies
        ' when either sort value is missing or the pair fails _OrdenValido. For example,
        ' CampoOrdena "HTC.Cantidad DESC, HTC.FechaHora" with TipoOrdena "asc" passes and produces
        ' ORDER BY HTC.Cantidad DESC, HTC.FechaHora asc.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL = strSQL & " ORDER BY IDConjunto, HTC.FechaHora"
        Else
            ' The sort text is inserted verbatim, which is why it has to pass _OrdenValido first.
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            ' The table name argument fixes the name of the DataTable that callers read from the
            ' returned DataSet.
            datos = cmd.SeleccionaDB(strSQL, "HistTransConjunto", Comando)
        Else
            datos = cmd.SeleccionaDB(strSQL, "HistTransConjunto")
        End If

        _Err = cmd.Err
        _ErrorStr = cmd.ErrorStr

        Return datos

    End Function

    ''' <summary>
    ''' Accepts the column text only if it is one or more comma-separated names made of word
    ''' characters and dots, each optionally followed by ASC or DESC. The direction must be exactly
    ''' ASC or DESC. Case is ignored and surrounding spaces are allowed, so "P.Nombre" passes while
    ''' "Nombre)" or "Cantidad;x" fails and Nothing returns False at once.
    ''' </summary>
    Private Shared Function _OrdenValido(ByVal campo As String, ByVal tipo As String) As Boolean
        If campo Is Nothing OrElse tipo Is Nothing Then Return False
        Dim patronCampo As String = "^\s*[\w\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\.]+(\s+(ASC|DESC))?)*\s*$"
        Return Regex.IsMatch(campo, patronCampo, RegexOptions.IgnoreCase) AndAlso _
               Regex.IsMatch(tipo, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function

End Class
