' Inserts, updates and queries transport appointments in the CitaTransporte table. It reads every
' value from inherited properties and writes query results and error status back into them. Each
' operation gets a database object from TipoDB("strConnSQL"), builds a SQL string by
' concatenation, runs it through EjecutaDB or SeleccionaDB, and then copies that object's Err and
' ErrorStr into _Err and _ErrorStr, which callers must check after each call. Once Comando has
' been set, every executor that tests _EsTransaccion passes that command along, so its statement
' runs inside the caller's transaction. Selections are routed by the OpcionConsulta and
' OpcionCuenta enums to private string builders, and SeleccionaProceso plus the plate routines
' load the first returned row back into the properties.
Imports LORSANIX.General_Module

''' <summary>
''' The record properties, _Err and _ErrorStr, the search and sort fields (CampoBusca, ValorBusca,
''' CampoOrdena, TipoOrdena) and helpers such as TipoDB, CadenaOuter and FormateaFechaHora are not
''' declared here; they come from CitaTransporteGenerica_Class or the imported General_Module.
''' </summary>
Public Class CitaTransporte_Class
    Inherits CitaTransporteGenerica_Class

#Region " Tipos de Datos "

    ' Enumera los posibles criterios de selección secuencial
    Public Enum OpcionConsulta
        ''' <summary>
        ''' Key lookup by IDCitaTransporte; it never reaches _CreaCondicion, because both
        ''' Selecciona(OpcionConsulta) and _SeleccionaProceso send it to _SeleccionaLlave, and
        ''' _CreaCondicion has no case for it.
        ''' </summary>
        SeleccionaLlave
        ''' <summary>
        ''' Exact match on the pair IDBodega and IDAnden, built by _CreaCadenaSeleccionaXAnden with
        ''' no ORDER BY.
        ''' </summary>
        SeleccionaXAnden
        ''' <summary>
        ''' Bodega, company and reception type; unlike the other options, its query joins Anden with
        ''' INNER JOIN, so appointments without an anden are left out.
        ''' </summary>
        SeleccionaXTipoRecepcion
        ''' <summary>
        ''' The three plate options each compare one plate column within IDBodega;
        ''' SeleccionaProcesoPorPlacas tries them in the order tractor, trailer 1, trailer 2.
        ''' </summary>
        SeleccionaXPlacaTractor
        SeleccionaXPlacaRemolque1
        SeleccionaXPlacaRemolque2
        ''' <summary>
        ''' Appointments whose state is 1 or 4, plus the optional bodega, company and search
        ''' filters.
        ''' </summary>
        SeleccionaPorCumplir
        ''' <summary>
        ''' Appointments whose state is 2 or 3, with the same optional filters as
        ''' SeleccionaPorCumplir.
        ''' </summary>
        SeleccionaPorCumplida
        ''' <summary>
        ''' States 1 through 4 together, leaving out any other state code.
        ''' </summary>
        SeleccionaPorCumplirCumplida
        ''' <summary>
        ''' Any state, or exactly IDEstadoCita when that property is non-zero; it also accepts
        ''' NoEcoTractor as a search field.
        ''' </summary>
        SeleccionaEnEstadoCita
    End Enum

    ''' <summary>
    ''' Picks which Count(*) query _CreaCuentaCondicion builds; every option yields a single
    ''' nRegistros column, which _CuentaPorCondicion reads.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorAnden
        ''' <summary>
        ''' Counts appointments of one bodega, company and reception type, with or without an anden.
        ''' </summary>
        CuentaRecepcionPorTipoRecepcion
        ''' <summary>
        ''' Same filter as CuentaRecepcionPorTipoRecepcion but counts only rows whose IDAnden is not
        ''' NULL.
        ''' </summary>
        CuentaAndenPorTipoRecepcion
        CuentaPorPlacaTractor
        CuentaPorPlacaRemolque1
        CuentaPorPlacaRemolque2
        ''' <summary>
        ''' Counts every appointment of one bodega and company, whatever its state.
        ''' </summary>
        CuentaTodos
        ''' <summary>
        ''' Counts the appointments of one bodega and company in the state held by IDEstadoCita.
        ''' </summary>
        CuentaEstadoCita
    End Enum

    ' Enumera los posibles tipos de modificación parcial
    Public Enum TipoModificacion
        ''' <summary>
        ''' Partial update that writes only IDEstadoCita for the current key.
        ''' </summary>
        EstadoCita
        ''' <summary>
        ''' Partial update that writes only IDAnden, storing NULL when the property is 0.
        ''' </summary>
        Anden
    End Enum

#End Region

#Region " Variables Miembro "

    ' Copia local de propiedades
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True the first time Comando is set and is never cleared in this class, so every
    ''' later statement that tests it runs through that command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDTipoTransporte As Integer
    Private _IDUsoAnden As Integer
#End Region

#Region " Propiedades Públicas "

    ''' <summary>
    ''' Setting any value, even Nothing, switches transaction mode on. Set it before calling Agrega,
    ''' Modifica or the selections that must take part in the caller's transaction.
    ''' </summary>
    Property Comando() As Object
        Get
            '  Devuelve el objeto comando pasado como argumento
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            '  Copia el argumento Comando en la copia local _Comando
            _Comando = Value
            ' activa la marca de transacción
            _EsTransaccion = True
        End Set
    End Property

#End Region

#Region " Procedimientos Privados "

    ''' <summary>
    ''' Builds one INSERT whose column list and VALUES list both hold the same twenty-four fields in
    ''' the same order, so adding a column means editing both lists together. Optional numeric keys
    ''' equal to 0 and texts or dates equal to Nothing are written as SQL NULL. A zero anden is
    ''' therefore stored as NULL rather than 0, which is what the IDAnden IS NOT NULL count depends
    ''' on.
    ''' </summary>
    Private Sub _Agrega()

        Dim DB As Object
        Dim Cadena As String


        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")


        'Constuye el string de consulta SQL para SQL Server
        Cadena = "INSERT INTO CitaTransporte(IDCitaTransporte, IDBodega, IDCompania, IDTipoRecepcion,"
        Cadena = Cadena & " IDEstadoCita, IDTipoTransporte, IDUnidadTransporte, IDAnden,"
        Cadena = Cadena & " IDOrigen, IDDestino, IDPeriodoCita, FechaHoraInicio, FechaHoraFin, FechaHoraEntrada,"
        Cadena = Cadena & " NombreOperador, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        Cadena = Cadena & " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"
        ' The key is written as a quoted literal. IDBodega, IDCompania, IDTipoRecepcion and
        ' IDEstadoCita are written unquoted and never turned into NULL, so they must hold valid
        ' values before Agrega is called.
        Cadena = Cadena & " VALUES('" & IDCitaTransporte & "'," & IDBodega.ToString & ","
        Cadena = Cadena & IDCompania.ToString & "," & IDTipoRecepcion.ToString & ","
        Cadena = Cadena & IDEstadoCita.ToString & ","
        ' Example: IDTipoTransporte = 0 puts "NULL," into the VALUES list, and IDTipoTransporte =
        ' 7 puts "7,".
        Cadena = Cadena & IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & ","
        Cadena = Cadena & IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & ","
        Cadena = Cadena & IIf(IDAnden = 0, "NULL", IDAnden.ToString) & ","
        ' Text keys are wrapped in single quotes only when present; a value equal to Nothing
        ' becomes the bare keyword NULL.
        Cadena = Cadena & IIf(IDOrigen = Nothing, "NULL", "'" & IDOrigen & "'") & ","
        Cadena = Cadena & IIf(IDDestino = Nothing, "NULL", "'" & IDDestino & "'") & ","
        Cadena = Cadena & IIf(IDPeriodoCita = 0, "NULL", IDPeriodoCita.ToString) & ","
        ' FechaHoraInicio has no NULL branch, so every appointment must carry a start time; its
        ' literal comes from FormateaFechaHora.
        Cadena = Cadena & FormateaFechaHora(FechaHoraInicio) & ","
        ' IIf evaluates both of its arguments, so FormateaFechaHora runs here even when the date
        ' is Nothing; only the text chosen depends on the test.
        Cadena = Cadena & IIf(FechaHoraFin = Nothing, "NULL", FormateaFechaHora(FechaHoraFin)) & ","
        Cadena = Cadena & IIf(FechaHoraEntrada = Nothing, "NULL", FormateaFechaHora(FechaHoraEntrada)) & ","
        Cadena = Cadena & IIf(NombreOperador = Nothing, "NULL", "'" & NombreOperador & "'") & ","
        Cadena = Cadena & IIf(PlacaTractor = Nothing, "NULL", "'" & PlacaTractor & "'") & ","
        Cadena = Cadena & IIf(PlacaRemolque1 = Nothing, "NULL", "'" & PlacaRemolque1 & "'") & ","
        Cadena = Cadena & IIf(PlacaRemolque2 = Nothing, "NULL", "'" & PlacaRemolque2 & "'") & ","
        Cadena = Cadena & IIf(NoEcoTractor = Nothing, "NULL", "'" & NoEcoTractor & "'") & ","
        Cadena = Cadena & IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & NoEcoRemolque1 & "'") & ","
        Cadena = Cadena & IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & NoEcoRemolque2 & "'") & ","
        Cadena = Cadena & IIf(Observacion = Nothing, "NULL", "'" & Observacion & "'") & ","
        Cadena = Cadena & IIf(Nota1 = Nothing, "NULL", "'" & Nota1 & "'") & ","
        ' The last value closes the VALUES list with a parenthesis instead of a comma.
        Cadena = Cadena & IIf(Nota2 = Nothing, "NULL", "'" & Nota2 & "'") & ")"

        'Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        'establecida por Transaccion 
        If _EsTransaccion Then
            DB.EjecutaDB(Cadena, Comando)
        Else
            DB.EjecutaDB(Cadena)
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr


    End Sub

    ''' <summary>
    ''' Builds a DELETE aimed at the single key IDCitaTransporte and then copies the database
    ''' object's error status into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object
        Dim Cadena As String


        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Constuye el string2 de consulta SQL para SQL Server
        Cadena = "DELETE FROM CitaTransporte" & " WHERE IDCitaTransporte = '" & IDCitaTransporte & "'"

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Full update that rewrites every non-key column from the current property values. Any
    ''' property the caller has not loaded first, for example through SeleccionaProceso, overwrites
    ''' the stored value, and zero or Nothing values become NULL. The row is found only by
    ''' IDCitaTransporte, which this statement never changes.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object

        Dim Cadena As String
        'Obtiene la conexión con la base de datos

        DB = TipoDB("strConnSQL")



        'Construye la consulta SQL para SQL Server
        Cadena = "UPDATE CitaTransporte"
        Cadena = Cadena & " SET IDBodega       = " & IDBodega.ToString & ","
        Cadena = Cadena & " IDCompania         = " & IDCompania.ToString & ","
        Cadena = Cadena & " IDTipoRecepcion    = " & IDTipoRecepcion.ToString & ","
        Cadena = Cadena & " IDEstadoCita       = " & IDEstadoCita.ToString & ","
        Cadena = Cadena & " IDTipoTransporte   = " & IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & ","
        Cadena = Cadena & " IDUnidadTransporte = " & IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & ","
        Cadena = Cadena & " IDAnden            = " & IIf(IDAnden = 0, "NULL", IDAnden.ToString) & ","
        Cadena = Cadena & " IDOrigen           = " & IIf(IDOrigen = Nothing, "NULL", "'" & IDOrigen & "'") & ","
        Cadena = Cadena & " IDDestino          = " & IIf(IDDestino = Nothing, "NULL", "'" & IDDestino & "'") & ","
        Cadena = Cadena & " IDPeriodoCita      = " & IIf(IDPeriodoCita = 0, "NULL", IDPeriodoCita.ToString) & ","
        ' As in _Agrega, FechaHoraInicio is always written and never set to NULL.
        Cadena = Cadena & " FechaHoraInicio    = " & FormateaFechaHora(FechaHoraInicio) & ","
        Cadena = Cadena & " FechaHoraFin       = " & IIf(FechaHoraFin = Nothing, "NULL", FormateaFechaHora(FechaHoraFin)) & ","
        Cadena = Cadena & " FechaHoraEntrada   = " & IIf(FechaHoraEntrada = Nothing, "NULL", FormateaFechaHora(FechaHoraEntrada)) & ","
        Cadena = Cadena & " NombreOperador     = " & IIf(NombreOperador = Nothing, "NULL", "'" & NombreOperador & "'") & ","
        Cadena = Cadena & " PlacaTractor       = " & IIf(PlacaTractor = Nothing, "NULL", "'" & PlacaTractor & "'") & ","
        Cadena = Cadena & " PlacaRemolque1     = " & IIf(PlacaRemolque1 = Nothing, "NULL", "'" & PlacaRemolque1 & "'") & ","
        Cadena = Cadena & " PlacaRemolque2     = " & IIf(PlacaRemolque2 = Nothing, "NULL", "'" & PlacaRemolque2 & "'") & ","
        Cadena = Cadena & " NoEcoTractor       = " & IIf(NoEcoTractor = Nothing, "NULL", "'" & NoEcoTractor & "'") & ","
        Cadena = Cadena & " NoEcoRemolque1     = " & IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & NoEcoRemolque1 & "'") & ","
        Cadena = Cadena & " NoEcoRemolque2     = " & IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & NoEcoRemolque2 & "'") & ","
        Cadena = Cadena & " Observacion        = " & IIf(Observacion = Nothing, "NULL", "'" & Observacion & "'") & ","
        Cadena = Cadena & " Nota1              = " & IIf(Nota1 = Nothing, "NULL", "'" & Nota1 & "'") & ","
        Cadena = Cadena & " Nota2              = " & IIf(Nota2 = Nothing, "NULL", "'" & Nota2 & "'")
        ' If no row has this key, the UPDATE matches nothing and changes no data.
        Cadena = Cadena & " WHERE IDCitaTransporte = '" & IDCitaTransporte & "'"


        'Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        'establecida por Transaccion 
        If _EsTransaccion Then
            DB.EjecutaDB(Cadena, Comando)
        Else
            DB.EjecutaDB(Cadena)
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds a one-column UPDATE so a partial change touches only IDEstadoCita or only IDAnden and
    ''' leaves the other stored columns as they are. Both TipoModificacion values are handled, and
    ''' each statement ends with a WHERE on the key.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As TipoModificacion) As String

        Dim Cadena As String

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = "UPDATE CitaTransporte SET"

        Select Case OpcionModifica
            Case TipoModificacion.EstadoCita
                Cadena = Cadena & " IDEstadoCita = " & IDEstadoCita.ToString
                Cadena = Cadena & " WHERE IDCitaTransporte = '" & IDCitaTransporte & "'"
            Case TipoModificacion.Anden
                ' An anden of 0 clears the column; for example, IDAnden = 0 produces "SET IDAnden
                ' = NULL WHERE IDCitaTransporte= '...'".
                Cadena = Cadena & " IDAnden = " & IIf(IDAnden = 0, "NULL", IDAnden.ToString)
                Cadena = Cadena & " WHERE IDCitaTransporte= '" & IDCitaTransporte & "'"
        End Select

        Return (Cadena)

    End Function

    ''' <summary>
    ''' Runs the partial statement from _CreaCadenaModificacion with the same transaction and
    ''' error-status handling as the full update.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim DB As Object
        Dim Cadena As String

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        'Construye la consulta SQL de acuerdo con la opción de modificación
        Cadena = _CreaCadenaModificacion(OpcionModifica)

        'Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        'establecida por Transaccion 
        If _EsTransaccion Then
            DB.EjecutaDB(Cadena, Comando)
        Else
            DB.EjecutaDB(Cadena)
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns appointment rows with names taken from the lookup tables, optionally narrowed to one
    ''' bodega and one company. The INNER JOINs need a matching Bodega, Compania, TipoRecepcion and
    ''' EstadoCita row, so an appointment missing any of them drops out. The LEFT OUTER JOINs keep
    ''' rows whose optional keys are NULL and return NULL for those names.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, "
        Cadena = Cadena & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        Cadena = Cadena & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, "
        Cadena = Cadena & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, "
        Cadena = Cadena & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, "
        Cadena = Cadena & " CT.Nota1, CT.Nota2"
        Cadena = Cadena & " FROM CitaTransporte AS CT INNER JOIN"
        Cadena = Cadena & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        Cadena = Cadena & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        Cadena = Cadena & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        Cadena = Cadena & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        ' Anden is matched on the pair IDBodega and IDAnden, so the same anden number in two
        ' bodegas resolves to two different Anden rows.
        Cadena = Cadena & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        Cadena = Cadena & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        Cadena = Cadena & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Cadena = Cadena & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        ' WHERE 1 = 1 lets each optional filter below be added the same way, always starting with
        ' " AND".
        Cadena = Cadena & " WHERE 1 = 1"

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            Cadena = Cadena & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            Cadena = Cadena & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        ' The ORDER BY is added without any check, so CampoOrdena must name a column of the
        ' result, and TipoOrdena should be ASC, DESC or empty, before Selecciona is called.
        Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena


        ' Ejecuta la consulta SQL
        DS = DB.SeleccionaDB(Cadena, "CitaTransporte")

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Uses the same column list as _Selecciona but keeps exactly one bodega and anden. Both values
    ''' are written without a check, so a zero anden matches only rows holding 0, never rows holding
    ''' NULL. No ORDER BY is added, so SeleccionaProceso loads whichever matching row the server
    ''' returns first.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXAnden(ByVal cadOuter As String) As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server
        sCad = "SELECT  CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, " _
                & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, " _
                & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, " _
                & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, " _
                & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, " _
                & " CT.Nota1, CT.Nota2" _
                & " FROM CitaTransporte AS CT INNER JOIN" _
                & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN" _
                & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN" _
                & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN" _
                & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN" _
                & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN" _
                & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN" _
                & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN" _
                & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita" _
                & " WHERE CT.IDBodega = " & IDBodega.ToString _
                & " AND CT.IDAnden = " & IDAnden.ToString
        Return (sCad)

    End Function

    ''' <summary>
    ''' Joins Anden with INNER JOIN instead of LEFT OUTER JOIN, so appointments without an assigned
    ''' anden are excluded. Rows are filtered on bodega, company and reception type and ordered by
    ''' IDCitaTransporte.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXTipoRecepcion(ByVal cadOuter As String) As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server
        sCad = "SELECT  CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, " _
                & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, " _
                & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, " _
                & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, " _
                & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, " _
                & " CT.Nota1, CT.Nota2" _
                & " FROM CitaTransporte AS CT INNER JOIN" _
                & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN" _
                & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita INNER JOIN" _
                & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN" _
                & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN" _
                & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN" _
                & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN" _
                & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN" _
                & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita" _
                & " WHERE CT.IDBodega = " & IDBodega.ToString _
                & " AND CT.IDCompania = " & IDCompania.ToString _
                & " AND CT.IDTipoRecepcion = " & IDTipoRecepcion.ToString _
                & " ORDER BY IDCitaTransporte"
        Return (sCad)

    End Function

    ''' <summary>
    ''' Exact tractor-plate match within one bodega. Replace doubles each single quote in the plate,
    ''' so a value such as AB'12 stays inside one SQL literal.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXPlacaTractor(ByVal cadOuter As String) As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server
        sCad = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, " _
                & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, " _
                & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, " _
                & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, " _
                & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, " _
                & " CT.Nota1, CT.Nota2" _
                & " FROM CitaTransporte AS CT INNER JOIN" _
                & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN" _
                & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN" _
                & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN" _
                & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN" _
                & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN" _
                & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN" _
                & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN" _
                & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita" _
                & " WHERE CT.IDBodega = " & IDBodega.ToString _
                & " AND CT.PlacaTractor = '" & Replace(PlacaTractor, "'", "''") _
                & "'"
        Return (sCad)

    End Function

    ''' <summary>
    ''' Same shape as the tractor search, comparing PlacaRemolque1 with the quote-doubled first
    ''' trailer plate.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXPlacaRemolque1(ByVal cadOuter As String) As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server
        sCad = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, " _
                & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, " _
                & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, " _
                & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, " _
                & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, " _
                & " CT.Nota1, CT.Nota2" _
                & " FROM CitaTransporte AS CT INNER JOIN" _
                & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN" _
                & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN" _
                & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN" _
                & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN" _
                & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN" _
                & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN" _
                & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN" _
                & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita" _
                & " WHERE CT.IDBodega = " & IDBodega.ToString _
                & " AND CT.PlacaRemolque1 = '" & Replace(PlacaRemolque1, "'", "''") _
                & "'"
        Return (sCad)

    End Function

    ''' <summary>
    ''' Same shape again for PlacaRemolque2; it is the last plate column tried by
    ''' SeleccionaProcesoPorPlacas.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXPlacaRemolque2(ByVal cadOuter As String) As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server
        sCad = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, " _
                & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, " _
                & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, " _
                & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, " _
                & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, " _
                & " CT.Nota1, CT.Nota2" _
                & " FROM CitaTransporte AS CT INNER JOIN" _
                & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN" _
                & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN" _
                & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN" _
                & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN" _
                & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN" _
                & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN" _
                & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN" _
                & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita" _
                & " WHERE CT.IDBodega = " & IDBodega.ToString _
                & " AND CT.PlacaRemolque2 = '" & Replace(PlacaRemolque2, "'", "''") _
                & "'"
        Return (sCad)

    End Function

    ''' <summary>
    ''' Builds the list of appointments in states 1 and 4, the codes that
    ''' _SeleccionaMonitoreoCitasOrigen labels Programadas and Incumplidas. It then adds the
    ''' optional bodega and company filters, at most one search condition chosen by CampoBusca, and
    ''' a sort.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorCumplir(ByVal cadOuter As String) As String

        Dim sCad As String


        sCad = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, "
        sCad = sCad & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        sCad = sCad & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, "
        sCad = sCad & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, "
        sCad = sCad & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, "
        sCad = sCad & " CT.Nota1, CT.Nota2"
        sCad = sCad & " FROM CitaTransporte AS CT INNER JOIN"
        sCad = sCad & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        sCad = sCad & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        sCad = sCad & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        sCad = sCad & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        sCad = sCad & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        sCad = sCad & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        sCad = sCad & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        sCad = sCad & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        sCad = sCad & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        sCad = sCad & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        ' The state filter is fixed; the conditions added below can only narrow it further.
        sCad = sCad & " WHERE CT.IDEstadoCita IN (1,4)"

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            sCad = sCad & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            sCad = sCad & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        ' CampoBusca is compared with TipoBusqueda member names, the same strings _ComboSeleccion
        ' returns, so it must hold one of those exact names; any other value adds no search
        ' condition. ValorBusca is inserted as typed: a prefix for the LIKE columns and a bare
        ' number for the ID columns.
        Select Case CampoBusca
            Case TipoBusqueda.IDCitaTransporte.ToString
                ' Prefix search: a ValorBusca of CT01 matches every key that starts with CT01.
                sCad = sCad + " AND IDCitaTransporte LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.FechaCita.ToString
                ' The date search covers one whole day. The lower bound is ValorBusca formatted by
                ' FormateaFecha, and the upper bound is the same day at 23:59:59, built with
                ' ConvierteFecha and AgregaHoraAFecha.
                sCad = sCad + " AND FechaHoraInicio >= " + FormateaFecha(ValorBusca)
                Dim fechFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                sCad = sCad + " AND FechaHoraInicio <= " + FormateaFecha(fechFin)
            Case TipoBusqueda.IDTipoRecepcion.ToString
                ' The ID searches compare with equality, not a prefix, so ValorBusca must be a
                ' complete numeric value.
                sCad = sCad + " AND CT.IDTipoRecepcion = " + ValorBusca
            Case TipoBusqueda.TipoRecepcion.ToString
                sCad = sCad + " AND TR.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDEstadoCita.ToString
                sCad = sCad + " AND CT.IDEstadoCita = " + ValorBusca
            Case TipoBusqueda.EstadoCita.ToString
                sCad = sCad + " AND EC.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDAnden.ToString
                sCad = sCad + " AND CT.IDAnden = " + ValorBusca
            Case TipoBusqueda.Anden.ToString
                sCad = sCad + " AND A.Nombre LIKE '" + ValorBusca + "%'"
            ' This case uses a string literal because TipoBusqueda has no plate member; it matches
            ' the name the Monitoreo list returns.
            Case "PlacaTractor"
                sCad = sCad + " AND PlacaTractor LIKE '" + ValorBusca + "%'"
        End Select

        ' Both sort fields must be set to be used; otherwise results fall back to ascending
        ' IDCitaTransporte. And evaluates both comparisons, which does no harm here.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            sCad = sCad + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        Else
            sCad = sCad + " ORDER BY IDCitaTransporte"
        End If



        Return (sCad)

    End Function
    ''' <summary>
    ''' Same as the pending list except for the state filter IN (2,3), the codes the monitoring
    ''' query counts as Cumplidas and CumplidasTarde. When adding a search field, keep the search
    ''' cases of both builders in step.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorCumplida(ByVal cadOuter As String) As String

        Dim sCad As String


        sCad = "SELECT  CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, "
        sCad = sCad & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        sCad = sCad & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, "
        sCad = sCad & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, "
        sCad = sCad & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, "
        sCad = sCad & " CT.Nota1, CT.Nota2"
        sCad = sCad & " FROM CitaTransporte AS CT INNER JOIN"
        sCad = sCad & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        sCad = sCad & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        sCad = sCad & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        sCad = sCad & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        sCad = sCad & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        sCad = sCad & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        sCad = sCad & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        sCad = sCad & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        sCad = sCad & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        sCad = sCad & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        ' Only states 2 and 3 qualify; the bodega, company and search filters below can only
        ' narrow this set.
        sCad = sCad & " WHERE CT.IDEstadoCita IN (2,3)"

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            sCad = sCad & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            sCad = sCad & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        Select Case CampoBusca
            Case TipoBusqueda.IDCitaTransporte.ToString
                sCad = sCad + " AND IDCitaTransporte LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.FechaCita.ToString
                sCad = sCad + " AND FechaHoraInicio >= " + FormateaFecha(ValorBusca)
                Dim fechFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                sCad = sCad + " AND FechaHoraInicio <= " + FormateaFecha(fechFin)
            Case TipoBusqueda.IDTipoRecepcion.ToString
                sCad = sCad + " AND CT.IDTipoRecepcion = " + ValorBusca
            Case TipoBusqueda.TipoRecepcion.ToString
                sCad = sCad + " AND TR.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDEstadoCita.ToString
                sCad = sCad + " AND CT.IDEstadoCita = " + ValorBusca
            Case TipoBusqueda.EstadoCita.ToString
                sCad = sCad + " AND EC.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDAnden.ToString
                sCad = sCad + " AND CT.IDAnden = " + ValorBusca
            Case TipoBusqueda.Anden.ToString
                sCad = sCad + " AND A.Nombre LIKE '" + ValorBusca + "%'"
            Case "PlacaTractor"
                sCad = sCad + " AND PlacaTractor LIKE '" + ValorBusca + "%'"
        End Select

        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            sCad = sCad + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        Else
            sCad = sCad + " ORDER BY IDCitaTransporte"
        End If

        Return (sCad)

    End Function


    ''' <summary>
    ''' Covers states 1 through 4 together, leaving out state 5, which the monitoring query reports
    ''' as Canceladas.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorCumplirCumplida(ByVal cadOuter As String) As String

        Dim sCad As String


        sCad = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, "
        sCad = sCad & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        sCad = sCad & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, "
        sCad = sCad & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, "
        sCad = sCad & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, "
        sCad = sCad & " CT.Nota1, CT.Nota2"
        sCad = sCad & " FROM CitaTransporte AS CT INNER JOIN"
        sCad = sCad & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        sCad = sCad & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        sCad = sCad & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        sCad = sCad & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        sCad = sCad & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        sCad = sCad & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        sCad = sCad & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        sCad = sCad & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        sCad = sCad & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        sCad = sCad & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        sCad = sCad & " WHERE CT.IDEstadoCita IN (1,2,3,4)"

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            sCad = sCad & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            sCad = sCad & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        Select Case CampoBusca
            Case TipoBusqueda.IDCitaTransporte.ToString
                ' In this builder, every ValorBusca passes through Replace, which doubles single
                ' quotes before the value is embedded.
                sCad = sCad + " AND IDCitaTransporte LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.FechaCita.ToString
                sCad = sCad + " AND FechaHoraInicio >= " + FormateaFecha(ValorBusca)
                Dim fechFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                sCad = sCad + " AND FechaHoraInicio <= " + FormateaFechaHora(fechFin)
            Case TipoBusqueda.IDTipoRecepcion.ToString
                ' ID searches compare with a quoted literal here. When the column is numeric, SQL
                ' Server converts the literal, so a non-numeric ValorBusca makes the query fail
                ' instead of matching nothing.
                sCad = sCad + " AND CT.IDTipoRecepcion = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.TipoRecepcion.ToString
                sCad = sCad + " AND TR.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.IDEstadoCita.ToString
                sCad = sCad + " AND CT.IDEstadoCita = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.EstadoCita.ToString
                sCad = sCad + " AND EC.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.IDAnden.ToString
                sCad = sCad + " AND CT.IDAnden = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.Anden.ToString
                sCad = sCad + " AND A.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "PlacaTractor"
                sCad = sCad + " AND PlacaTractor LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
        End Select

        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            sCad = sCad + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        Else
            sCad = sCad + " ORDER BY IDCitaTransporte"
        End If

        Return (sCad)

    End Function

    ''' <summary>
    ''' Lists appointments in any state, or only in IDEstadoCita when that property is non-zero. It
    ''' also supports searching by NoEcoTractor, one of the names in the Monitoreo search list.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaEnEstadoCita(ByVal cadOuter As String) As String

        Dim sCad As String

        sCad = "SELECT IDCitaTransporte, CT.IDBodega, B.Nombre NombreBodega, CT.IDCompania,"
        sCad = sCad & " C.Nombre NombreCompania, CT.IDTipoRecepcion, TR.Nombre NombreTipoRecepcion,"
        sCad = sCad & " CT.IDEstadoCita, EC.Nombre NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre NombreTipoTransporte,"
        sCad = sCad & " CT.IDUnidadTransporte, UT.Nombre NombreUnidadTransporte, CT.IDAnden, A.Nombre NombreAnden,"
        sCad = sCad & " CT.IDOrigen, O.Nombre NombreOrigen, CT.IDDestino, D.Nombre NombreDestino,"
        sCad = sCad & " CT.IDPeriodoCita, PC.Nombre NombrePeriodoCita, FechaHoraInicio,"
        sCad = sCad & " FechaHoraFin, FechaHoraEntrada, NombreOperador, PlacaTractor,"
        sCad = sCad & " PlacaRemolque1, PlacaRemolque2, NoEcoTractor, NoEcoRemolque1,"
        sCad = sCad & " NoEcoRemolque2, CT.Observacion, CT.Nota1, CT.Nota2"
        sCad = sCad & " FROM CitaTransporte AS CT INNER JOIN"
        sCad = sCad & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        sCad = sCad & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        sCad = sCad & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        sCad = sCad & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        sCad = sCad & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        sCad = sCad & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        sCad = sCad & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        sCad = sCad & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        sCad = sCad & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        sCad = sCad & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        sCad = sCad & " WHERE 1 = 1"

        ' IDEstadoCita = 0 leaves the state unfiltered; IDEstadoCita = 2 adds " AND
        ' CT.IDEstadoCita =2".
        If IDEstadoCita <> Nothing Then
            sCad = sCad & " AND CT.IDEstadoCita =" & IDEstadoCita.ToString
        End If

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            sCad = sCad & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            sCad = sCad & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        Select Case CampoBusca
            Case TipoBusqueda.IDCitaTransporte.ToString
                sCad = sCad + " AND IDCitaTransporte LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.FechaCita.ToString
                sCad = sCad + " AND FechaHoraInicio >= " + FormateaFecha(ValorBusca)
                Dim fechFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                sCad = sCad + " AND FechaHoraInicio <= " + FormateaFecha(fechFin)
            Case TipoBusqueda.IDTipoRecepcion.ToString
                sCad = sCad + " AND CT.IDTipoRecepcion = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.TipoRecepcion.ToString
                sCad = sCad + " AND TR.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.IDEstadoCita.ToString
                sCad = sCad + " AND CT.IDEstadoCita = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.EstadoCita.ToString
                sCad = sCad + " AND EC.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.IDAnden.ToString
                sCad = sCad + " AND CT.IDAnden = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.Anden.ToString
                sCad = sCad + " AND A.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "PlacaTractor"
                sCad = sCad + " AND PlacaTractor LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            ' The NoEcoTractor case adds a prefix search on the tractor's economic number
            ' alongside the plate search.
            Case "NoEcoTractor"
                sCad = sCad + " AND NoEcoTractor LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
        End Select

        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            sCad = sCad + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        Else
            sCad = sCad + " ORDER BY IDCitaTransporte"
        End If

        Return (sCad)

    End Function

    ''' <summary>
    ''' Combines current appointments with rows from HistTransCitaTransporte through UNION ALL,
    ''' applying the same state, bodega, company and search filters to each branch. One appointment
    ''' can therefore appear once in each branch. Both SELECT lists must keep the same number and
    ''' order of columns for the union to work.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaEnEstadoCitaConHistorico(ByVal cadOuter As String) As String

        Dim sCad As String


        sCad = "SELECT IDCitaTransporte, CT.IDBodega, B.Nombre NombreBodega, CT.IDCompania,"
        sCad = sCad & " C.Nombre NombreCompania, CT.IDTipoRecepcion, TR.Nombre NombreTipoRecepcion,"
        sCad = sCad & " CT.IDEstadoCita, EC.Nombre NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre NombreTipoTransporte,"
        sCad = sCad & " CT.IDUnidadTransporte, UT.Nombre NombreUnidadTransporte, CT.IDAnden, A.Nombre NombreAnden,"
        sCad = sCad & " CT.IDOrigen, O.Nombre NombreOrigen, CT.IDDestino, D.Nombre NombreDestino,"
        sCad = sCad & " CT.IDPeriodoCita, PC.Nombre NombrePeriodoCita, FechaHoraInicio,"
        sCad = sCad & " FechaHoraFin, FechaHoraEntrada, NombreOperador, PlacaTractor,"
        sCad = sCad & " PlacaRemolque1, PlacaRemolque2, NoEcoTractor, NoEcoRemolque1,"
        sCad = sCad & " NoEcoRemolque2, CT.Observacion, CT.Nota1, CT.Nota2"
        sCad = sCad & " FROM CitaTransporte AS CT INNER JOIN"
        sCad = sCad & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        sCad = sCad & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        sCad = sCad & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        sCad = sCad & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        sCad = sCad & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        sCad = sCad & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        sCad = sCad & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        sCad = sCad & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        sCad = sCad & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        sCad = sCad & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        sCad = sCad & " WHERE 1 = 1"

        If IDEstadoCita <> Nothing Then
            sCad = sCad & " AND CT.IDEstadoCita =" & IDEstadoCita.ToString
        End If

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            sCad = sCad & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            sCad = sCad & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        Select Case CampoBusca
            Case TipoBusqueda.IDCitaTransporte.ToString
                sCad = sCad + " AND IDCitaTransporte LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.FechaCita.ToString
                sCad = sCad + " AND FechaHoraInicio >= " + FormateaFecha(ValorBusca)
                Dim fechFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                sCad = sCad + " AND FechaHoraInicio <= " + FormateaFecha(fechFin)
            Case TipoBusqueda.IDTipoRecepcion.ToString
                sCad = sCad + " AND CT.IDTipoRecepcion = " + ValorBusca
            Case TipoBusqueda.TipoRecepcion.ToString
                sCad = sCad + " AND TR.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDEstadoCita.ToString
                sCad = sCad + " AND CT.IDEstadoCita = " + ValorBusca
            Case TipoBusqueda.EstadoCita.ToString
                sCad = sCad + " AND EC.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDAnden.ToString
                sCad = sCad + " AND CT.IDAnden = " + ValorBusca
            Case TipoBusqueda.Anden.ToString
                sCad = sCad + " AND A.Nombre LIKE '" + ValorBusca + "%'"
            Case "PlacaTractor"
                sCad = sCad + " AND PlacaTractor LIKE '" + ValorBusca + "%'"
            Case "NoEcoTractor"
                sCad = sCad + " AND NoEcoTractor LIKE '" + ValorBusca + "%'"
        End Select

        ' UNION ALL keeps duplicate rows, so a row is returned once for each branch it matches.
        sCad = sCad & " UNION ALL"
        sCad = sCad & " SELECT HTCT.IDCitaTransporte, HTCT.IDBodega, B.Nombre AS NombreBodega, HTCT.IDCompania, C.Nombre AS NombreCompania, HTCT.IDTipoRecepcion, "
        sCad = sCad & " TR.Nombre AS NombreTipoRecepcion, HTCT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, HTCT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        sCad = sCad & " HTCT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, HTCT.IDAnden, A.Nombre AS NombreAnden, HTCT.IDOrigen, O.Nombre AS NombreOrigen, "
        sCad = sCad & " HTCT.IDDestino, D.Nombre AS NombreDestino, HTCT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, HTCT.FechaHoraInicio, HTCT.FechaHoraFin, "
        sCad = sCad & " HTCT.FechaHoraEntrada, HTCT.NombreOperador, HTCT.PlacaTractor, HTCT.PlacaRemolque1, HTCT.PlacaRemolque2, HTCT.NoEcoTractor, HTCT.NoEcoRemolque1, "
        sCad = sCad & " HTCT.NoEcoRemolque2, HTCT.Observacion, HTCT.Nota1, HTCT.Nota2"
        sCad = sCad & " FROM HistTransCitaTransporte AS HTCT INNER JOIN"
        sCad = sCad & " Bodega AS B ON HTCT.IDBodega = B.IDBodega INNER JOIN"
        sCad = sCad & " Compania AS C ON HTCT.IDCompania = C.IDCompania INNER JOIN"
        sCad = sCad & " TipoRecepcion AS TR ON HTCT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        sCad = sCad & " EstadoCita AS EC ON HTCT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        sCad = sCad & " Anden AS A ON HTCT.IDBodega = A.IDBodega AND HTCT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        sCad = sCad & " TipoTransporte AS TT ON HTCT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        sCad = sCad & " UnidadTransporte AS UT ON HTCT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        sCad = sCad & " Origen AS O ON HTCT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        sCad = sCad & " Destino AS D ON HTCT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        sCad = sCad & " PeriodoCita AS PC ON HTCT.IDPeriodoCita = PC.IDPeriodoCita"
        ' The history branch has its own WHERE 1 = 1, so its optional filters are added the same
        ' way as in the first branch.
        sCad = sCad & " WHERE 1 = 1"

        If IDEstadoCita <> Nothing Then
            sCad = sCad & " AND HTCT.IDEstadoCita =" & IDEstadoCita.ToString
        End If

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            sCad = sCad & " AND HTCT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            sCad = sCad & " AND HTCT.IDCompania = " & IDCompania.ToString
        End If

        Select Case CampoBusca
            Case TipoBusqueda.IDCitaTransporte.ToString
                sCad = sCad + " AND IDCitaTransporte LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.FechaCita.ToString
                sCad = sCad + " AND FechaHoraInicio >= " + FormateaFecha(ValorBusca)
                Dim fechFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                sCad = sCad + " AND FechaHoraInicio <= " + FormateaFecha(fechFin)
            Case TipoBusqueda.IDTipoRecepcion.ToString
                sCad = sCad + " AND HTCT.IDTipoRecepcion = " + ValorBusca
            Case TipoBusqueda.TipoRecepcion.ToString
                sCad = sCad + " AND TR.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDEstadoCita.ToString
                sCad = sCad + " AND HTCT.IDEstadoCita = " + ValorBusca
            Case TipoBusqueda.EstadoCita.ToString
                sCad = sCad + " AND EC.Nombre LIKE '" + ValorBusca + "%'"
            Case TipoBusqueda.IDAnden.ToString
                sCad = sCad + " AND HTCT.IDAnden = " + ValorBusca
            Case TipoBusqueda.Anden.ToString
                sCad = sCad + " AND A.Nombre LIKE '" + ValorBusca + "%'"
            Case "PlacaTractor"
                sCad = sCad + " AND PlacaTractor LIKE '" + ValorBusca + "%'"
            Case "NoEcoTractor"
                sCad = sCad + " AND NoEcoTractor LIKE '" + ValorBusca + "%'"
        End Select

        ' This single ORDER BY sorts the whole union result, so it must name a column of the first
        ' SELECT list.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            sCad = sCad + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        Else
            sCad = sCad + " ORDER BY IDCitaTransporte"
        End If

        Return (sCad)


    End Function

    ''' <summary>
    ''' Maps a query option to its SQL builder and returns the string. SeleccionaLlave has no case
    ''' and would leave the result Nothing, which is why its callers route that option to
    ''' _SeleccionaLlave.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        Dim cadena As String


        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaXAnden
                cadena = _CreaCadenaSeleccionaXAnden(cadOuter)
            Case OpcionConsulta.SeleccionaXTipoRecepcion
                cadena = _CreaCadenaSeleccionaXTipoRecepcion(cadOuter)
            Case OpcionConsulta.SeleccionaXPlacaTractor
                cadena = _CreaCadenaSeleccionaXPlacaTractor(cadOuter)
            Case OpcionConsulta.SeleccionaXPlacaRemolque1
                cadena = _CreaCadenaSeleccionaXPlacaRemolque1(cadOuter)
            Case OpcionConsulta.SeleccionaXPlacaRemolque2
                cadena = _CreaCadenaSeleccionaXPlacaRemolque2(cadOuter)
            Case OpcionConsulta.SeleccionaPorCumplir
                cadena = _CreaCadenaSeleccionaPorCumplir(cadOuter)
            Case OpcionConsulta.SeleccionaPorCumplida
                cadena = _CreaCadenaSeleccionaPorCumplida(cadOuter)
            Case OpcionConsulta.SeleccionaPorCumplirCumplida
                cadena = _CreaCadenaSeleccionaPorCumplirCumplida(cadOuter)
            Case OpcionConsulta.SeleccionaEnEstadoCita
                cadena = _CreaCadenaSeleccionaEnEstadoCita(cadOuter)
        End Select

        Return (cadena)

    End Function

    ''' <summary>
    ''' Runs whichever builder _CreaCondicion picks for the option. The Integer parameter is
    ''' converted implicitly to OpcionConsulta when passed on. The query goes through Comando when a
    ''' transaction is active.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim DB As Object
        Dim cadOuter As String
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Obtiene la cadena de Outer Joins necesaria
        cadOuter = CadenaOuter()

        ' Constuye el string de consulta SQL de acuerdo con la opción de consulta
        Cadena = _CreaCondicion(OpcionConsulta, cadOuter)

        ' Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        ' establecida por Transaccion
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Reads the appointment whose IDCitaTransporte equals the current property, with all lookup
    ''' names, so the key must be set first. _SeleccionaProceso treats an empty result as a
    ''' missing-record error.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = "SELECT CT.IDCitaTransporte, CT.IDBodega, B.Nombre AS NombreBodega, CT.IDCompania, C.Nombre AS NombreCompania, CT.IDTipoRecepcion, "
        Cadena = Cadena & " TR.Nombre AS NombreTipoRecepcion, CT.IDEstadoCita, EC.Nombre AS NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        Cadena = Cadena & " CT.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, CT.IDAnden, A.Nombre AS NombreAnden, CT.IDOrigen, O.Nombre AS NombreOrigen, CT.IDDestino, "
        Cadena = Cadena & " D.Nombre AS NombreDestino, CT.IDPeriodoCita, PC.Nombre AS NombrePeriodoCita, CT.FechaHoraInicio, CT.FechaHoraFin, CT.FechaHoraEntrada, "
        Cadena = Cadena & " CT.NombreOperador, CT.PlacaTractor, CT.PlacaRemolque1, CT.PlacaRemolque2, CT.NoEcoTractor, CT.NoEcoRemolque1, CT.NoEcoRemolque2, CT.Observacion, "
        Cadena = Cadena & " CT.Nota1, CT.Nota2"
        Cadena = Cadena & " FROM CitaTransporte AS CT INNER JOIN"
        Cadena = Cadena & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        Cadena = Cadena & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        Cadena = Cadena & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        Cadena = Cadena & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        Cadena = Cadena & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        Cadena = Cadena & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        Cadena = Cadena & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Cadena = Cadena & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        Cadena = Cadena & " WHERE IDCitaTransporte = '" & IDCitaTransporte & "'"

        ' Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        ' establecida por Transaccion
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Search over current appointments for listing: optional bodega and company filters plus one
    ''' condition chosen by CampoBusca and ValorBusca, with ValorBusca quote-doubled in every case.
    ''' Unlike the list builders, it adds CampoOrdena and TipoOrdena without a fallback, so
    ''' CampoOrdena must be set.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = "SELECT IDCitaTransporte, CT.IDBodega, B.Nombre NombreBodega, CT.IDCompania,"
        Cadena = Cadena & " C.Nombre NombreCompania, CT.IDTipoRecepcion, TR.Nombre NombreTipoRecepcion,"
        Cadena = Cadena & " CT.IDEstadoCita, EC.Nombre NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre NombreTipoTransporte,"
        Cadena = Cadena & " CT.IDUnidadTransporte, UT.Nombre NombreUnidadTransporte, CT.IDAnden, A.Nombre NombreAnden,"
        Cadena = Cadena & " CT.IDOrigen, O.Nombre NombreOrigen, CT.IDDestino, D.Nombre NombreDestino,"
        Cadena = Cadena & " CT.IDPeriodoCita, PC.Nombre NombrePeriodoCita, FechaHoraInicio,"
        Cadena = Cadena & " FechaHoraFin, FechaHoraEntrada, NombreOperador, PlacaTractor,"
        Cadena = Cadena & " PlacaRemolque1, PlacaRemolque2, NoEcoTractor, NoEcoRemolque1,"
        Cadena = Cadena & " NoEcoRemolque2, CT.Observacion, CT.Nota1, CT.Nota2"
        Cadena = Cadena & " FROM CitaTransporte AS CT INNER JOIN"
        Cadena = Cadena & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        Cadena = Cadena & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        Cadena = Cadena & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        Cadena = Cadena & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        Cadena = Cadena & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        Cadena = Cadena & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        Cadena = Cadena & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Cadena = Cadena & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        Cadena = Cadena & " WHERE 1 = 1"

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDBodega <> Nothing Then
            Cadena = Cadena & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            Cadena = Cadena & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        Select Case CampoBusca
            Case TipoBusqueda.IDCitaTransporte.ToString
                Cadena = Cadena + " AND IDCitaTransporte LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.FechaCita.ToString
                Cadena = Cadena + " AND FechaHoraInicio >= " + FormateaFecha(ValorBusca)
                Dim fechFin As Date = AgregaHoraAFecha(ConvierteFecha(ValorBusca.Trim), 23, 59, 59)
                Cadena = Cadena + " AND FechaHoraInicio <= " + FormateaFecha(fechFin)
            Case TipoBusqueda.IDTipoRecepcion.ToString
                Cadena = Cadena + " AND CT.IDTipoRecepcion = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.TipoRecepcion.ToString
                Cadena = Cadena + " AND TR.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.IDEstadoCita.ToString
                Cadena = Cadena + " AND CT.IDEstadoCita = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.EstadoCita.ToString
                Cadena = Cadena + " AND EC.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case TipoBusqueda.IDAnden.ToString
                Cadena = Cadena + " AND CT.IDAnden = '" + Replace(ValorBusca, "'", "''") + "'"
            Case TipoBusqueda.Anden.ToString
                Cadena = Cadena + " AND A.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "PlacaTractor"
                Cadena = Cadena + " AND PlacaTractor LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
        End Select

        Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        ' Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        ' establecida por Transaccion
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Copies row 0 of the given table into the properties and the backing name fields. Callers
    ''' must make sure at least one row exists, because Rows(0) throws on an empty table. The table
    ''' must also carry every column named here, as the full-row queries of this class do.
    ''' </summary>
    Private Sub _AsignaRecepcionTransporte(ByVal TablaDatos As DataTable)

        ' Asigna los valores del primer registro a las propiedades del objeto
        IDCitaTransporte = TablaDatos.Rows(0)("IDCitaTransporte")
        IDBodega = TablaDatos.Rows(0)("IDBodega")
        _NombreBodega = TablaDatos.Rows(0)("NombreBodega")
        IDCompania = TablaDatos.Rows(0)("IDCompania")
        _NombreCompania = TablaDatos.Rows(0)("NombreCompania")
        IDTipoRecepcion = TablaDatos.Rows(0)("IDTipoRecepcion")
        _NombreTipoRecepcion = TablaDatos.Rows(0)("NombreTipoRecepcion")
        IDEstadoCita = TablaDatos.Rows(0)("IDEstadoCita")
        _NombreEstadoCita = TablaDatos.Rows(0)("NombreEstadoCita")
        ' Nullable columns are checked with IsNull first. Assigning DBNull to a typed property
        ' would fail, so a NULL becomes Nothing, which turns into the type's default: 0 for
        ' numbers, Nothing for strings, the default Date for dates.
        IDTipoTransporte = IIf(TablaDatos.Rows(0).IsNull("IDTipoTransporte"), Nothing, TablaDatos.Rows(0)("IDTipoTransporte"))
        _NombreTipoTransporte = IIf(TablaDatos.Rows(0).IsNull("NombreTipoTransporte"), Nothing, TablaDatos.Rows(0)("NombreTipoTransporte"))
        IDUnidadTransporte = IIf(TablaDatos.Rows(0).IsNull("IDUnidadTransporte"), Nothing, TablaDatos.Rows(0)("IDUnidadTransporte"))
        _NombreUnidadTransporte = IIf(TablaDatos.Rows(0).IsNull("NombreUnidadTransporte"), Nothing, TablaDatos.Rows(0)("NombreUnidadTransporte"))
        IDAnden = IIf(TablaDatos.Rows(0).IsNull("IDAnden"), Nothing, TablaDatos.Rows(0)("IDAnden"))
        _NombreAnden = IIf(TablaDatos.Rows(0).IsNull("NombreAnden"), Nothing, TablaDatos.Rows(0)("NombreAnden"))
        IDOrigen = IIf(TablaDatos.Rows(0).IsNull("IDOrigen"), Nothing, TablaDatos.Rows(0)("IDOrigen"))
        _NombreOrigen = IIf(TablaDatos.Rows(0).IsNull("NombreOrigen"), Nothing, TablaDatos.Rows(0)("NombreOrigen"))
        IDDestino = IIf(TablaDatos.Rows(0).IsNull("IDDestino"), Nothing, TablaDatos.Rows(0)("IDDestino"))
        _NombreDestino = IIf(TablaDatos.Rows(0).IsNull("NombreDestino"), Nothing, TablaDatos.Rows(0)("NombreDestino"))
        IDPeriodoCita = IIf(TablaDatos.Rows(0).IsNull("IDPeriodoCita"), Nothing, TablaDatos.Rows(0)("IDPeriodoCita"))
        _NombrePeriodoCita = IIf(TablaDatos.Rows(0).IsNull("NombrePeriodoCita"), Nothing, TablaDatos.Rows(0)("NombrePeriodoCita"))
        ' FechaHoraInicio is read without a NULL check, matching the rule that every stored
        ' appointment has a start time.
        FechaHoraInicio = TablaDatos.Rows(0)("FechaHoraInicio")
        FechaHoraFin = IIf(TablaDatos.Rows(0).IsNull("FechaHoraFin"), Nothing, TablaDatos.Rows(0)("FechaHoraFin"))
        FechaHoraEntrada = IIf(TablaDatos.Rows(0).IsNull("FechaHoraEntrada"), Nothing, TablaDatos.Rows(0)("FechaHoraEntrada"))
        NombreOperador = IIf(TablaDatos.Rows(0).IsNull("NombreOperador"), Nothing, TablaDatos.Rows(0)("NombreOperador"))
        PlacaTractor = IIf(TablaDatos.Rows(0).IsNull("PlacaTractor"), Nothing, TablaDatos.Rows(0)("PlacaTractor"))
        PlacaRemolque1 = IIf(TablaDatos.Rows(0).IsNull("PlacaRemolque1"), Nothing, TablaDatos.Rows(0)("PlacaRemolque1"))
        PlacaRemolque2 = IIf(TablaDatos.Rows(0).IsNull("PlacaRemolque2"), Nothing, TablaDatos.Rows(0)("PlacaRemolque2"))
        NoEcoTractor = IIf(TablaDatos.Rows(0).IsNull("NoEcoTractor"), Nothing, TablaDatos.Rows(0)("NoEcoTractor"))
        NoEcoRemolque1 = IIf(TablaDatos.Rows(0).IsNull("NoEcoRemolque1"), Nothing, TablaDatos.Rows(0)("NoEcoRemolque1"))
        NoEcoRemolque2 = IIf(TablaDatos.Rows(0).IsNull("NoEcoRemolque2"), Nothing, TablaDatos.Rows(0)("NoEcoRemolque2"))
        Observacion = IIf(TablaDatos.Rows(0).IsNull("Observacion"), Nothing, TablaDatos.Rows(0)("Observacion"))
        Nota1 = IIf(TablaDatos.Rows(0).IsNull("Nota1"), Nothing, TablaDatos.Rows(0)("Nota1"))
        Nota2 = IIf(TablaDatos.Rows(0).IsNull("Nota2"), Nothing, TablaDatos.Rows(0)("Nota2"))

    End Sub

    ''' <summary>
    ''' Loads one appointment into the properties. It fetches a DataSet for the option and, if the
    ''' query succeeded and returned rows, copies the first row; otherwise the properties keep their
    ''' values. An empty result sets _Err; for the key, anden and plate options it also writes a
    ''' message naming the missing value, while for the other options _ErrorStr keeps whatever the
    ''' query left.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        ' Starting both at Nothing lets the cleanup at the end test them even when the query fails
        ' before DS or DT is assigned.
        Dim DS As DataSet = Nothing
        Dim DT As DataTable = Nothing

        ' Recupera el registro de acuerdo con la opción de consulta
        Select Case OpcionConsulta
            ' The key option skips _Selecciona because _CreaCondicion has no builder for it; the
            ' explicit plate cases and Case Else all make the same call.
            Case OpcionConsulta.SeleccionaLlave
                DS = _SeleccionaLlave()
            Case OpcionConsulta.SeleccionaXAnden
                DS = _Selecciona(OpcionConsulta)
            Case OpcionConsulta.SeleccionaXPlacaTractor
                DS = _Selecciona(OpcionConsulta)
            Case OpcionConsulta.SeleccionaXPlacaRemolque1
                DS = _Selecciona(OpcionConsulta)
            Case OpcionConsulta.SeleccionaXPlacaRemolque2
                DS = _Selecciona(OpcionConsulta)
            Case Else
                DS = _Selecciona(OpcionConsulta)
        End Select

        ' Verifica que no hubieron errores en la consulta
        If Not _Err Then

            ' Lee el resultado del Dataset en un Datatable
            DT = DS.Tables(0)

            ' Verifica que hubieron registros en el Datatable
            If DT.Rows.Count > 0 Then
                ' Only the first row is used when several match, for example two appointments with
                ' the same tractor plate in one bodega.
                _AsignaRecepcionTransporte(DT)
            Else
                ' A missing record is reported through _Err, the same channel as a database error,
                ' so callers cannot tell the two apart by _Err alone.
                _Err = True
                Select Case OpcionConsulta
                    Case OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad CitaTransporte para el IDCitaTransporte " & IDCitaTransporte
                    Case OpcionConsulta.SeleccionaXAnden
                        _ErrorStr = "Falta información en la entidad CitaTransporte para el IDBodega, IDAnden " & IDBodega.ToString & "," & IDAnden
                    Case OpcionConsulta.SeleccionaXPlacaTractor
                        _ErrorStr = "Falta información en la entidad CitaTransporte para la PlacaTractor" & PlacaTractor
                    Case OpcionConsulta.SeleccionaXPlacaRemolque1
                        _ErrorStr = "Falta información en la entidad CitaTransporte para la PlacaRemolque1 " & PlacaRemolque1
                    Case OpcionConsulta.SeleccionaXPlacaRemolque2
                        _ErrorStr = "Falta información en la entidad CitaTransporte para la PlacaRemolque2 " & PlacaRemolque2
                End Select
            End If

        End If

        ' Libera los objetos utilizados
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Query-by-example over current appointments: each property that is set adds one equality
    ''' filter. A caller clears the fields it does not want to match, sets the rest and calls
    ''' SeleccionaBuscaGeneral. FechaHoraInicio and FechaHoraFin both apply to the start time and
    ''' form an inclusive range.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB As Object
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = "SELECT IDCitaTransporte, CT.IDBodega, B.Nombre NombreBodega, CT.IDCompania,"
        Cadena = Cadena & " C.Nombre NombreCompania, CT.IDTipoRecepcion, TR.Nombre NombreTipoRecepcion,"
        Cadena = Cadena & " CT.IDEstadoCita, EC.Nombre NombreEstadoCita, CT.IDTipoTransporte, TT.Nombre NombreTipoTransporte,"
        Cadena = Cadena & " CT.IDUnidadTransporte, UT.Nombre NombreUnidadTransporte, CT.IDAnden, A.Nombre NombreAnden,"
        Cadena = Cadena & " CT.IDOrigen, O.Nombre NombreOrigen, CT.IDDestino, D.Nombre NombreDestino,"
        Cadena = Cadena & " CT.IDPeriodoCita, PC.Nombre NombrePeriodoCita, FechaHoraInicio,"
        Cadena = Cadena & " FechaHoraFin, FechaHoraEntrada, NombreOperador, PlacaTractor,"
        Cadena = Cadena & " PlacaRemolque1, PlacaRemolque2, NoEcoTractor, NoEcoRemolque1,"
        Cadena = Cadena & " NoEcoRemolque2, CT.Observacion, CT.Nota1, CT.Nota2"
        Cadena = Cadena & " FROM CitaTransporte AS CT INNER JOIN"
        Cadena = Cadena & " Bodega AS B ON CT.IDBodega = B.IDBodega INNER JOIN"
        Cadena = Cadena & " Compania AS C ON CT.IDCompania = C.IDCompania INNER JOIN"
        Cadena = Cadena & " TipoRecepcion AS TR ON CT.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        Cadena = Cadena & " EstadoCita AS EC ON CT.IDEstadoCita = EC.IDEstadoCita LEFT OUTER JOIN"
        Cadena = Cadena & " Anden AS A ON CT.IDBodega = A.IDBodega AND CT.IDAnden = A.IDAnden LEFT OUTER JOIN"
        Cadena = Cadena & " TipoTransporte AS TT ON CT.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " UnidadTransporte AS UT ON CT.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        Cadena = Cadena & " Origen AS O ON CT.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        Cadena = Cadena & " Destino AS D ON CT.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Cadena = Cadena & " PeriodoCita AS PC ON CT.IDPeriodoCita = PC.IDPeriodoCita"
        Cadena = Cadena & " WHERE 1 = 1 "

        ' Aquí añadimos más condiciones de acuerdo con los parámetros pasados al procedimiento
        If IDCitaTransporte <> Nothing Then
            Cadena = Cadena & " AND IDCitaTransporte = '" & IDCitaTransporte & "'"
        End If

        If IDBodega <> Nothing Then
            Cadena = Cadena & " AND CT.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            Cadena = Cadena & " AND CT.IDCompania = " & IDCompania.ToString
        End If

        If IDTipoRecepcion <> Nothing Then
            Cadena = Cadena & " AND CT.IDTipoRecepcion = " & IDTipoRecepcion.ToString
        End If

        If IDEstadoCita <> Nothing Then
            Cadena = Cadena & " AND CT.IDEstadoCita = " & IDEstadoCita.ToString
        End If

        If IDTipoTransporte <> Nothing Then
            Cadena = Cadena & " AND CT.IDTipoTransporte = " & IDTipoTransporte.ToString
        End If

        If IDUnidadTransporte <> Nothing Then
            Cadena = Cadena & " AND CT.IDUnidadTransporte = " & IDUnidadTransporte.ToString
        End If

        If IDAnden <> Nothing Then
            Cadena = Cadena & " AND CT.IDAnden = " & IDAnden.ToString
        End If

        ' Origin and destination keys are compared as quoted literals, as _Agrega stores them.
        If IDOrigen <> Nothing Then
            Cadena = Cadena & " AND CT.IDOrigen = '" & IDOrigen & "'"
        End If

        If IDDestino <> Nothing Then
            Cadena = Cadena & " AND CT.IDDestino = '" & IDDestino & "'"
        End If

        ' Example: with FechaHoraInicio set and FechaHoraFin left as Nothing, every appointment
        ' starting at or after that moment is returned.
        If FechaHoraInicio <> Nothing Then
            Cadena = Cadena & " AND CT.FechaHoraInicio >= " & FormateaFechaHora(FechaHoraInicio)
        End If

        ' FechaHoraFin limits the start time, not the end time, so an appointment that starts
        ' inside the range but ends after it is still returned.
        If FechaHoraFin <> Nothing Then
            Cadena = Cadena & " AND CT.FechaHoraInicio <= " & FormateaFechaHora(FechaHoraFin)
        End If

        ' Or evaluates both sides; if either sort field is missing, results fall back to
        ' IDCitaTransporte.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDCitaTransporte"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        ' establecida por Transaccion
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Produces one summary row per origin for a bodega and company, counting appointments by
    ''' state. The derived table unions current appointments with, for each history appointment,
    ''' only its rows at the latest fechahora, each grouped with a count. The outer query then sums
    ''' those counts per state with CASE. Example: an origin with three current appointments in
    ''' state 1 and two history appointments last recorded in state 2 yields Programadas 3,
    ''' Cumplidas 2 and TotalCitas 5.
    ''' </summary>
    Private Function _SeleccionaMonitoreoCitasOrigen() As DataSet
        Dim DB As Object
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Obtiene la cadena de Outer Joins necesaria
        CadenaOuter()

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = "select ct.idcompania,ct.idbodega,ct.IDOrigen,o.nombre NombreOrigen, sum(case idestadocita when 1 then total else 0 end) as Programadas,"
        Cadena = Cadena & " " & vbTab & "sum(case idestadocita when 2 then total else 0 end) as Cumplidas,"
        Cadena = Cadena & " " & vbTab & "sum(case idestadocita when 3 then total else 0 end) as CumplidasTarde,"
        Cadena = Cadena & " " & vbTab & "sum(case idestadocita when 4 then total else 0 end) as Incumplidas,"
        Cadena = Cadena & " " & vbTab & "sum(case idestadocita when 5 then total else 0 end) as Canceladas,"
        ' TotalCitas adds up every state, including codes outside 1 to 5, so it can exceed the sum
        ' of the five state columns.
        Cadena = Cadena & " " & vbTab & "sum(total)TotalCitas"
        ' Grouping by FechaHoraInicio inside the derived table keeps that column available, so the
        ' date filters below can apply to it after the union.
        Cadena = Cadena & " from(select idcompania,idbodega,idorigen, idestadocita, count(*) total,FechaHoraInicio"
        ' The nolock hint reads without taking shared locks, so the counts can include changes
        ' that are not yet committed.
        Cadena = Cadena & "         from citatransporte(nolock)"
        Cadena = Cadena & "  " & vbTab & vbTab & "  group by idcompania,idbodega,idorigen, idestadocita,FechaHoraInicio"
        Cadena = Cadena & "         union all"
        Cadena = Cadena & " " & vbTab & vbTab & "select a.idcompania,a.idbodega,a.idorigen,a.idestadocita,count(*)total,FechaHoraInicio"
        Cadena = Cadena & " " & vbTab & vbTab & "from histtranscitatransporte a(nolock)"
        ' The correlated subquery keeps only each history appointment's most recent snapshot, so
        ' an appointment recorded several times in history is counted under its state at that last
        ' time.
        Cadena = Cadena & " " & vbTab & vbTab & "where a.fechahora=(select max(b.fechahora)from histtranscitatransporte b(nolock)where b.idcitatransporte=a.idcitatransporte)"
        Cadena = Cadena & " " & vbTab & vbTab & "group by a.idcompania,a.idbodega,a.idorigen,a.idestadocita,FechaHoraInicio)ct"
        Cadena = Cadena & " " & vbTab & "inner join Origen o(nolock)On o.idorigen=ct.idorigen"
        ' Bodega and company are always applied, so both must be set; origin and the date range
        ' are optional.
        Cadena = Cadena & " Where CT.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & "    AND CT.IDCompania = " & IDCompania.ToString

        If IDOrigen <> Nothing Then
            Cadena = Cadena & " AND CT.IDOrigen = '" & IDOrigen & "'"
        End If

        If FechaHoraInicio <> Nothing Then
            Cadena = Cadena & " AND CT.FechaHoraInicio >= " & FormateaFechaHora(FechaHoraInicio)
        End If

        If FechaHoraFin <> Nothing Then
            Cadena = Cadena & " AND CT.FechaHoraInicio <= " & FormateaFechaHora(FechaHoraFin)
        End If

        ' Grouping by origin, name, bodega and company folds all the state counts of one origin
        ' into a single row.
        Cadena = Cadena & " GROUP BY ct.IDOrigen,O.Nombre,CT.IDBodega,CT.IDCompania"
        Cadena = Cadena & " ORDER BY ct.IDOrigen"

        ' Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        ' establecida por Transaccion
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Lists each appointment of one origin with its state, period, anden and times, taken from
    ''' current and history rows. It also returns DI, a count of the joined CitaDoctoIngreso rows.
    ''' IDOrigen is always added as a quoted literal, so it must be set before the call.
    ''' </summary>
    Private Function _SeleccionaMonitoreoCitasOrigenCita() As DataSet
        Dim DB As Object
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Obtiene la cadena de Outer Joins necesaria
        CadenaOuter()

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = " SELECT cita.IDBodega,cita.IDCompania,cita.IDCitaTransporte,MAX(cita.IDEstadoCita)IDEstadoCita,EC.Nombre EstadoCita,MAX(ISNULL(cita.IDAnden,0))IDAnden,cita.IDPeriodoCita " & vbTab
        ' Because CitaDoctoIngreso is joined with LEFT JOIN, COUNT(*) is at least 1: a current
        ' appointment with two linked documents gives DI 2, and one with no documents still gives
        ' DI 1.
        Cadena = Cadena & " " & vbTab & ",cita.FechaHoraInicio,cita.FechaHoraFin,COUNT(*)DI "
        Cadena = Cadena & " FROM (SELECT IDBodega,IDCompania,IDCitaTransporte,IDEstadoCita,IDAnden,IDOrigen,IDPeriodoCita,FechaHoraInicio,FechaHoraFin         "
        Cadena = Cadena & " " & vbTab & vbTab & "FROM citatransporte z(nolock)"
        Cadena = Cadena & "         UNION ALL"
        ' History rows are collapsed to one row per appointment, keeping the highest state code
        ' and the highest anden, with a NULL anden counted as 0, before they are unioned with the
        ' current rows.
        Cadena = Cadena & " " & vbTab & vbTab & "SELECT IDBodega,IDCompania,IDCitaTransporte,Max(IDEstadoCita),MAX(ISNULL(IDAnden,0))IDAnden,IDOrigen,IDPeriodoCita,FechaHoraInicio,FechaHoraFin " & vbTab & vbTab
        Cadena = Cadena & "         FROM HistTransCitaTransporte(NOLOCK)"
        Cadena = Cadena & " " & vbTab & vbTab & "GROUP BY IDBodega,IDCompania,IDCitaTransporte,IDOrigen,IDPeriodoCita,FechaHoraInicio,FechaHoraFin)Cita "
        Cadena = Cadena & " " & vbTab & "LEFT JOIN CitaDoctoIngreso CDI(NOLOCK)ON CDI.IDCitaTransporte=Cita.IDCitaTransporte "
        ' PeriodoCita and EstadoCita are INNER JOINs, so an appointment without a period or with
        ' an unknown state is left out of this list.
        Cadena = Cadena & " " & vbTab & "INNER JOIN PeriodoCita PC(NOLOCK)ON PC.IDPeriodoCita=Cita.IDPeriodoCita "
        Cadena = Cadena & " " & vbTab & "INNER JOIN EstadoCita EC(NOLOCK)ON EC.IDEstadoCita=Cita.IDEstadoCita "
        Cadena = Cadena & " WHERE Cita.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & "    AND Cita.IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND Cita.IDOrigen = '" & IDOrigen & "'"

        ' The date range filters on the start time, as in the origin summary.
        If FechaHoraInicio <> Nothing Then
            Cadena = Cadena & " AND Cita.FechaHoraInicio >= " & FormateaFechaHora(FechaHoraInicio)
        End If

        If FechaHoraFin <> Nothing Then
            Cadena = Cadena & " AND Cita.FechaHoraInicio <= " & FormateaFechaHora(FechaHoraFin)
        End If

        Cadena = Cadena & " GROUP BY cita.IDBodega,cita.IDCompania,cita.IDCitaTransporte,EC.Nombre,cita.IDPeriodoCita,"
        Cadena = Cadena & "         PC.Nombre, cita.FechaHoraInicio, cita.FechaHoraFin"
        Cadena = Cadena & " ORDER BY Cita.FechaHoraInicio"

        ' Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        ' establecida por Transaccion
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Lists the distinct income documents of a bodega and company. When IDCitaTransporte is set,
    ''' it keeps only documents linked to that appointment through one of three paths:
    ''' CitaDoctoIngreso, a current reception through RecepcionDoctoIngreso and RecepcionTransporte,
    ''' or a history reception through HistRecepcionDetIngreso and HistTransRecepcionTransporte.
    ''' </summary>
    Private Function _SeleccionaMonitoreoCitasOrigenCitaDocumento() As DataSet
        Dim DB As Object
        Dim Cadena As String
        Dim DS As DataSet

        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        ' Obtiene la cadena de Outer Joins necesaria
        CadenaOuter()

        ' Constuye el string de consulta SQL para SQL Server
        Cadena = " select Distinct di.IDDocumentoIngreso,di.IDEstadoIngreso,ei.Nombre,di.FechaInicio,di.FechaFin"
        Cadena = Cadena & " from DocumentoIngreso DI(nolock)"
        Cadena = Cadena & " " & vbTab & "Left join CitaDoctoIngreso CDI(nolock)on di.iddocumentoingreso=cdi.iddocumentoingreso"
        Cadena = Cadena & " " & vbTab & "left join RecepcionDoctoIngreso RDI(nolock)on rdi.iddocumentoingreso=di.iddocumentoingreso"
        Cadena = Cadena & " " & vbTab & "left join RecepcionTransporte RT(nolock)on rt.idrecepciontransporte=rdi.idrecepciontransporte"
        Cadena = Cadena & " " & vbTab & "left join HistRecepcionDetIngreso HRDI(nolock)on hrdi.iddocumentoingreso=di.iddocumentoingreso"
        Cadena = Cadena & " " & vbTab & "left join HistTransRecepcionTransporte HTRT(nolock)on htrt.idrecepciontransporte=hrdi.idrecepciontransporte"
        ' EstadoIngreso is an INNER JOIN, so a document without a matching state row is not
        ' returned.
        Cadena = Cadena & " " & vbTab & "inner join EstadoIngreso EI(nolock)on ei.idestadoingreso=di.idestadoingreso"
        Cadena = Cadena & " WHERE di.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & "    AND di.IDCompania = " & IDCompania.ToString

        ' The three alternatives sit in parentheses so the OR cannot escape the bodega and company
        ' filters. Documents with none of the three links drop out, because their joined columns
        ' are NULL.
        If IDCitaTransporte <> Nothing Then
            Cadena = Cadena & "    AND (cdi.idcitatransporte='" & IDCitaTransporte & "' "
            Cadena = Cadena & "    or rt.idcitatransporte='" & IDCitaTransporte & "' "
            Cadena = Cadena & "    or htrt.idcitatransporte='" & IDCitaTransporte & "')"
        End If

        If IDOrigen <> Nothing Then
            Cadena = Cadena & " AND di.IDOrigen = '" & IDOrigen & "'"
        End If

        ' Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        ' establecida por Transaccion
        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Turns a combo index into the search-field name that goes into CampoBusca. The General
    ''' positions match the list ComboBusqueda sends and the TipoBusqueda names the search builders
    ''' test. An index or Tipo outside the listed cases returns Nothing, and then the builders add
    ''' no search condition.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal Tipo As String = "General") As String

        Dim Campo As String

        Select Case Tipo
            Case "General"
                Select Case Seleccion
                    Case 0
                        Campo = "IDCitaTransporte"
                    Case 1
                        Campo = "FechaCita"
                    Case 2
                        Campo = "IDTipoRecepcion"
                    Case 3
                        Campo = "TipoRecepcion"
                    Case 4
                        Campo = "IDEstadoCita"
                    Case 5
                        Campo = "EstadoCita"
                    Case 6
                        Campo = "IDAnden"
                    Case 7
                        Campo = "Anden"
                End Select
            ' The Monitoreo positions feed the EnEstadoCita builders, whose literal cases include
            ' PlacaTractor and NoEcoTractor.
            Case "Monitoreo"
                Select Case Seleccion
                    Case 0
                        Campo = "IDCitaTransporte"
                    Case 1
                        Campo = "IDAnden"
                    Case 2
                        Campo = "PlacaTractor"
                    Case 3
                        Campo = "NoEcoTractor"
                End Select
        End Select

        Return Campo

    End Function


#Region "Metodos para agregar Anden desde Recepcion"


    ''' <summary>
    ''' Records a vehicle's arrival: it assigns the anden, transport type and unit to the
    ''' appointment and links the reception to it. Both UPDATEs go out in one batch, so with a
    ''' command set they share the caller's transaction. The state becomes 3 when the server clock
    ''' is past FechaHoraInicio and 2 otherwise; a start at 08:00 and an arrival at 08:30 gives 3.
    ''' </summary>
    Public Function AgregaAnden(ByVal _IDRecepcionTransporte As String)

        Dim DB As Object
        Dim Cadena As String


        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")

        'Construye la consulta SQL para SQL Server
        Cadena = "UPDATE CitaTransporte"
        Cadena = Cadena & " SET IDAnden = " & IIf(IDAnden = 0, "NULL", IDAnden.ToString)
        ' GETDATE() is evaluated on the database server, while FechaHoraEntrada below comes from
        ' the application clock through Date.Now.
        Cadena = Cadena & " ,IDEstadoCita= CASE WHEN GETDATE()>FechaHoraInicio THEN 3 ELSE 2 END "
        Cadena = Cadena & " ,IDTipoTransporte=" & IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString)
        Cadena = Cadena & " ,IDUnidadTransporte=" & IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString)
        Cadena = Cadena & " ,FechaHoraEntrada=" & FormateaFecha(Date.Now)
        ' The semicolon ends the first statement so that both run within the same batch.
        Cadena = Cadena & " WHERE IDCitaTransporte = '" & IDCitaTransporte & "'; "
        Cadena = Cadena & "UPDATE RecepcionTransporte"
        Cadena = Cadena & " SET IDCitaTransporte='" & IDCitaTransporte & "'"
        Cadena = Cadena & " ,IDTipoTransporte=" & IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString)
        Cadena = Cadena & " ,IDUnidadTransporte=" & IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString)
        ' The parameter is the reception key. The appointment key and the transport values come
        ' from the properties, which must be set before the call.
        Cadena = Cadena & " WHERE IDRecepcionTransporte='" & _IDRecepcionTransporte & "';"

        'Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        'establecida por Transaccion 
        If _EsTransaccion Then
            DB.EjecutaDB(Cadena, Comando)
        Else
            DB.EjecutaDB(Cadena)
        End If

        ' Recupera el status de los posibles errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

#End Region


    ''' <summary>
    ''' The member names, through ToString, are the CampoBusca values the search builders compare
    ''' against. Renaming a member changes the accepted strings and must be matched in
    ''' _ComboSeleccion and ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCitaTransporte
        FechaCita
        IDTipoRecepcion
        TipoRecepcion
        IDEstadoCita
        EstadoCita
        IDAnden
        Anden
    End Enum
    ''' <summary>
    ''' The names follow the order of the Monitoreo list that ComboBusqueda sends.
    ''' </summary>
    Private Enum TipoBusquedaMonitoreo
        IDCitaTransporte
        IDAnden
        PlacasTractor
        NoEcoTractor
    End Enum
    ''' <summary>
    ''' Counts the rows that carry the current key; the result is 0 when the key is absent.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server
        sCad = "SELECT Count(*) AS nRegistros" _
             & " FROM CitaTransporte" _
             & " WHERE IDCitaTransporte = '" & IDCitaTransporte & "'"

        Return (sCad)

    End Function

    ''' <summary>
    ''' Both IDBodega and IDAnden are required; a zero anden counts only rows holding 0, not rows
    ''' holding NULL.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorAnden() As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server
        sCad = "SELECT Count(*) AS nRegistros" _
             & " FROM CitaTransporte" _
             & " WHERE IDBodega = " & IDBodega.ToString _
             & " AND IDAnden = " & IDAnden.ToString

        Return (sCad)

    End Function

    ''' <summary>
    ''' Counts every appointment of the bodega, company and reception type, whether or not an anden
    ''' is assigned.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorTipoRecepcion() As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server

        sCad = "SELECT Count(*) AS nRegistros" _
                & " FROM CitaTransporte" _
                & " WHERE IDBodega = " & IDBodega.ToString _
                & " AND IDCompania = " & IDCompania.ToString _
                & " AND IDTipoRecepcion = " & IDTipoRecepcion.ToString

        Return (sCad)

    End Function

    ''' <summary>
    ''' Compares the quote-doubled plate exactly within the bodega; this is the first check in
    ''' CuentaPorPlacas and SeleccionaProcesoPorPlacas.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorPlacaTractor() As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server

        sCad = "SELECT Count(*) AS nRegistros" _
                & " FROM CitaTransporte" _
                & " WHERE IDBodega = " & IDBodega.ToString _
                & " AND PlacaTractor = '" & Replace(PlacaTractor, "'", "''") & "'"

        Return (sCad)

    End Function

    ''' <summary>
    ''' The second plate check, against the first trailer column.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorPlacaRemolque1() As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server

        sCad = "SELECT Count(*) AS nRegistros" _
                & " FROM CitaTransporte" _
                & " WHERE IDBodega = " & IDBodega.ToString _
                & " AND PlacaRemolque1 = '" & Replace(PlacaRemolque1, "'", "''") & "'"

        Return (sCad)

    End Function

    ''' <summary>
    ''' The last plate check, against the second trailer column.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorPlacaRemolque2() As String

        Dim sCad As String

        ' Constuye el string de consulta SQL para SQL Server

        sCad = "SELECT Count(*) AS nRegistros" _
                & " FROM CitaTransporte" _
                & " WHERE IDBodega = " & IDBodega.ToString _
                & " AND PlacaRemolque2 = '" & Replace(PlacaRemolque2, "'", "''") & "'"

        Return (sCad)

    End Function

    ''' <summary>
    ''' Adds IDAnden IS NOT NULL, so only appointments of that reception type that already have an
    ''' anden are counted. Since _Agrega and _Modifica store an anden of 0 as NULL, such an
    ''' appointment is not counted.
    ''' </summary>
    Private Function _CreaCadenaCuentaAndenPorTipoRecepcion() As String

        Dim sCad As String


        ' Constuye el string de consulta SQL para SQL Server

        sCad = "SELECT Count(*) AS nRegistros" _
                & " FROM CitaTransporte" _
                & " WHERE IDBodega = " & IDBodega.ToString _
                & " AND IDCompania = " & IDCompania.ToString _
                & " AND IDTipoRecepcion = " & IDTipoRecepcion.ToString _
                & " AND IDAnden IS NOT NULL"

        Return (sCad)

    End Function

    ''' <summary>
    ''' Counts every appointment of the bodega and company regardless of state or anden.
    ''' </summary>
    Private Function _CreaCadenaCuentaTodos() As String

        Dim sCad As String


        ' Constuye el string de consulta SQL para SQL Server

        sCad = "SELECT Count(*) AS nRegistros" _
                & " FROM CitaTransporte" _
                & " WHERE IDBodega = " & IDBodega.ToString _
                & " AND IDCompania = " & IDCompania.ToString

        Return (sCad)

    End Function

    ''' <summary>
    ''' Counts the bodega and company appointments whose state equals IDEstadoCita; the state is
    ''' written unconditionally, so a zero state counts rows holding 0.
    ''' </summary>
    Private Function _CreaCadenaCuentaEstadoCita() As String

        Dim sCad As String


        ' Constuye el string de consulta SQL para SQL Server

        sCad = "SELECT Count(*) AS nRegistros" _
               & " FROM CitaTransporte" _
               & " WHERE IDBodega = " & IDBodega.ToString _
               & " AND IDCompania = " & IDCompania.ToString _
               & " AND IDEstadoCita = " & IDEstadoCita.ToString

        Return (sCad)

    End Function

    ''' <summary>
    ''' Maps each of the nine OpcionCuenta values to its Count(*) builder.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim cadena As String


        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                cadena = _CreaCadenaCuentaPorLlave()
            Case OpcionCuenta.CuentaPorAnden
                cadena = _CreaCadenaCuentaPorAnden()
            Case OpcionCuenta.CuentaRecepcionPorTipoRecepcion
                cadena = _CreaCadenaCuentaPorTipoRecepcion()
            Case OpcionCuenta.CuentaAndenPorTipoRecepcion
                cadena = _CreaCadenaCuentaAndenPorTipoRecepcion()
            Case OpcionCuenta.CuentaPorPlacaTractor
                cadena = _CreaCadenaCuentaPorPlacaTractor()
            Case OpcionCuenta.CuentaPorPlacaRemolque1
                cadena = _CreaCadenaCuentaPorPlacaRemolque1()
            Case OpcionCuenta.CuentaPorPlacaRemolque2
                cadena = _CreaCadenaCuentaPorPlacaRemolque2()
            Case OpcionCuenta.CuentaTodos
                cadena = _CreaCadenaCuentaTodos()
            Case OpcionCuenta.CuentaEstadoCita
                cadena = _CreaCadenaCuentaEstadoCita()
        End Select

        Return (cadena)

    End Function


    ''' <summary>
    ''' Runs the count query for the option and returns nRegistros, or 0 when the query fails or
    ''' returns no row. _Err and _ErrorStr are written only on failure, so after a successful count
    ''' they still hold the values from the previous operation.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Dim Cadena As String
        Dim DB As Object
        Dim DS As DataSet
        Dim DT As DataTable

        Dim EstableceDatos As Integer = 0


        'Obtiene la conexión con la base de datos
        DB = TipoDB("strConnSQL")


        ' Obtiene la cadena de Outer Joins necesaria
        Dim cadOn As String
        ' The value returned by CadenaOuter is passed to _CreaCuentaCondicion.
        cadOn = CadenaOuter()


        'Constuye el string de consulta SQL para SQL Server
        Cadena = Cadena & _CreaCuentaCondicion(OpcionCuenta, cadOn)

        'Ejecuta la consulta SQL.  Si es Transacción, utiliza la conexión
        'establecida por Transaccion 

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(Cadena, "CitaTransporte")
        End If

        ' Verifica que no hubieron errores en la consulta
        If Not (DB.err) Then

            ' Lee el resultado del Dataset en un Datatable
            DT = DS.Tables(0)

            ' Verifica que hubieron registros en el Datatable
            If DT.Rows.Count > 0 Then
                ' Count(*) without GROUP BY always returns one row; a NULL would become Nothing,
                ' which is 0 in the Integer variable.
                EstableceDatos = IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0)("nRegistros"))
            End If 'si hubieron registros en el Datatable

        Else
            ' Hubo errores al realizar la consulta

            _Err = DB.Err
            _ErrorStr = DB.ErrorStr

        End If 'si la consulta fue satisfactoria

        ' The Integer is widened to Double on return; the plate routines convert it back with
        ' CInt.
        Return (EstableceDatos)

    End Function
#End Region

#Region " Procedimientos Públicos "

    ' Crea un nuevo registro en la tabla CitaTransporte
    Public Sub Agrega()

        ' Llama al procedimiento _Agrega
        _Agrega()

    End Sub

    ' Elimina un registro en la tabla CitaTransporte
    Public Sub Elimina()

        ' Llama al procedimiento _Elimina
        _Elimina()

    End Sub

    ' Modifica un registro en la tabla CitaTransporte
    Public Sub Modifica()
        ' llama al procedimiento _Modifica()
        _Modifica()

    End Sub

    ''' <summary>
    ''' Partial-update overload: set IDCitaTransporte and the new value, then pass
    ''' TipoModificacion.EstadoCita or TipoModificacion.Anden to change only that column.
    ''' </summary>
    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub

    ' Recupera registros de la tabla CitaTransporte
    Public Function Selecciona() As DataSet

        ' Llama al procedimiento _Selecciona
        Selecciona = _Selecciona()

    End Function

    'Recupera un registro específico de la tabla CitaTransporte independientemente del estado
    'del objeto clase.

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        ' The key option goes to _SeleccionaLlave because _CreaCondicion has no builder for it.
        If OpcionConsulta = OpcionConsulta.SeleccionaLlave Then
            Return _SeleccionaLlave()
        End If
        ' Assigning to the function name sets the value returned when End Function is reached.
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    ''' <summary>
    ''' Returns the row for the current IDCitaTransporte without loading it into the properties.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function


    ''' <summary>
    ''' Requires CampoOrdena to be set, since _SeleccionaBusca adds the ORDER BY without a fallback.
    ''' </summary>
    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()

    End Function

    ''' <summary>
    ''' Loads the first matching row into the properties; check _Err afterwards to tell a loaded
    ''' record from a missing one.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    ''' <summary>
    ''' Each property that is set becomes one filter; see _SeleccionaBuscaGeneral.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()

    End Function
    ''' <summary>
    ''' IDBodega and IDCompania must be set; IDOrigen and the date range are optional.
    ''' </summary>
    Public Function SeleccionaMonitoreoCitasOrigen() As DataSet
        SeleccionaMonitoreoCitasOrigen = _SeleccionaMonitoreoCitasOrigen()

    End Function

    ''' <summary>
    ''' IDBodega, IDCompania and IDOrigen must be set before the call.
    ''' </summary>
    Public Function SeleccionaMonitoreoCitasOrigenCita() As DataSet
        SeleccionaMonitoreoCitasOrigenCita = _SeleccionaMonitoreoCitasOrigenCita()

    End Function

    ''' <summary>
    ''' IDBodega and IDCompania must be set; IDCitaTransporte and IDOrigen narrow the list when
    ''' present.
    ''' </summary>
    Public Function SeleccionaMonitoreoCitasOrigenCitaDocumento() As DataSet
        SeleccionaMonitoreoCitasOrigenCitaDocumento = _SeleccionaMonitoreoCitasOrigenCitaDocumento()

    End Function

    ''' <summary>
    ''' Sends the comma-separated field names of the chosen list to _ComboBusqueda. Their order must
    ''' match the indexes _ComboSeleccion decodes; for example, position 1 is FechaCita in the
    ''' General list. A Tipo other than General or Monitoreo sends nothing.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal Tipo As String = "General")
        Select Case Tipo
            Case "General"
                _ComboBusqueda("IDCitaTransporte,FechaCita,IDTipoRecepcion,TipoRecepcion,IDEstadoCita,EstadoCita,IDAnden,Anden", ddlBusqueda)
            Case "Monitoreo"
                _ComboBusqueda("IDCitaTransporte,IDAnden,PlacasTractor,NoEcoTractor", ddlBusqueda)

        End Select
    End Sub

    ''' <summary>
    ''' Decodes an index from the list filled by ComboBusqueda with the same Tipo.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal Tipo As String = "General") As String
        Return _ComboSeleccion(Seleccion, Tipo)
    End Function

    ''' <summary>
    ''' Returns the count as a Double; see _CuentaPorCondicion for how failures are handled.
    ''' </summary>
    Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        ' Llama al procedimiento _CuentaPorCondicion
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)

    End Function

#Region "Sección para el procesamiento de la cita por placa"

    ''' <summary>
    ''' Looks for one plate string in the tractor column, then trailer 1, then trailer 2 of a
    ''' bodega, stops at the first column with matches and returns that count. Example: a plate
    ''' stored twice as trailer 1 and never as tractor returns 2 after two queries. IDBodega,
    ''' PlacaTractor and, when they are reached, the trailer plates are left set to the searched
    ''' value.
    ''' </summary>
    Function CuentaPorPlacas(ByVal lIDBodega As Long, ByVal sPlacas As String) As Double
        'se asignan la identificacion de la bodega y sus placas en el objeto Cita
        IDBodega = CInt(lIDBodega)
        PlacaTractor = sPlacas

        ' CuentaPorPlacas doubles as the result variable, so assigning it here sets the value
        ' returned.
        CuentaPorPlacas = CInt(_CuentaPorCondicion(OpcionCuenta.CuentaPorPlacaTractor))

        'Se validan las placas del tractor
        If CuentaPorPlacas = 0 AndAlso Not _Err Then
            'si no se encontro la cita por placas de tractor, entonces se buscan las placas del 
            'remolque 1
            PlacaRemolque1 = sPlacas
            ' Reached only when the tractor check found nothing and _Err is not set.
            CuentaPorPlacas = CInt(_CuentaPorCondicion(OpcionCuenta.CuentaPorPlacaRemolque1))

            'se validan las placas del remolque
            If Not _Err AndAlso CuentaPorPlacas = 0 Then
                'si no se encontraron las placas en la entidad remolque 1
                'se buscan las placas en el objeto remolque2
                PlacaRemolque2 = sPlacas
                ' Reached only when the first trailer check also found nothing; its count is
                ' returned as is, including 0.
                CuentaPorPlacas = CInt(_CuentaPorCondicion(OpcionCuenta.CuentaPorPlacaRemolque2))
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the appointment for a plate with the same tractor, trailer 1, trailer 2 order as
    ''' CuentaPorPlacas and loads its first row through _SeleccionaProceso. Each check counts first
    ''' and loads only when the count is positive. A failed count returns 0 and is treated like no
    ''' match, so the search moves on to the next column.
    ''' </summary>
    Sub SeleccionaProcesoPorPlacas(ByVal lIDBodega As Long, ByVal sPlacas As String)
        'se asignan la identificacion de la bodega y sus placas en el objeto Cita
        IDBodega = CInt(lIDBodega)
        PlacaTractor = sPlacas
        'se buscan las placas en el objeto transportista
        If CInt(_CuentaPorCondicion(OpcionCuenta.CuentaPorPlacaTractor)) > 0 Then
            'se encontro en el objeto cita, recuperamos los valores de ese objeto
            _SeleccionaProceso(OpcionConsulta.SeleccionaXPlacaTractor)
        Else
            'si no se encontro la cita por placas de tractor, entonces se buscan las placas del 
            'remolque 1
            PlacaRemolque1 = sPlacas
            ' The first trailer check runs only after the tractor count came back as 0.
            If CInt(_CuentaPorCondicion(OpcionCuenta.CuentaPorPlacaRemolque1)) > 0 Then
                'se encontro en el objeto cita, recuperamos los valores de ese objeto
                _SeleccionaProceso(OpcionConsulta.SeleccionaXPlacaRemolque1)
            Else
                'si no se encontraron las placas en la entidad remolque 1
                'se buscan las placas en el objeto remolque2
                PlacaRemolque2 = sPlacas
                ' The second trailer check is the last chance before the not-found error below.
                If CInt(_CuentaPorCondicion(OpcionCuenta.CuentaPorPlacaRemolque2)) > 0 Then
                    'se encontro en el objeto cita, recuperamos los valores de ese objeto
                    _SeleccionaProceso(OpcionConsulta.SeleccionaXPlacaRemolque2)
                Else
                    'No se encontro la cita por placas
                    _Err = True
                    ' PlacaTractor still holds sPlacas here, so the message names the plate that
                    ' was searched.
                    _ErrorStr = "Falta información en la entidad CitaTransporte para la Placa" & PlacaTractor
                End If
            End If
        End If

    End Sub
#End Region


#End Region

End Class
