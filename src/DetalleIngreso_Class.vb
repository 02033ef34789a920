' Stores and queries the detail lines of an inbound document, which are DetalleIngreso rows keyed
' by IDDocumentoIngreso and IDDetalleIngreso, along with their per-invoice breakdown rows in
' DesgloseIngresoFactura. Callers set properties on the object, some of them inherited from
' DetalleIngresoGenerica_Class, and then call a public method. Each public method forwards to a
' private one that builds a SQL string from those properties, runs it through the helper returned
' by TipoDB("strConnSQL") and copies the helper's Err and ErrorStr into _Err and _ErrorStr. Once
' Comando has been assigned, every later call hands that object to the helper as well. Text is
' passed through _Texto before being quoted, and a caller's sort clause is used only when
' _OrdenValido accepts it.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Math
Imports System.Text.RegularExpressions
Public Class DetalleIngreso_Class
    Inherits DetalleIngresoGenerica_Class

    ''' <summary>
    ''' Command object passed to the database helper on every call once Comando has been set. It is
    ''' declared without a type, so it is an Object.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Becomes True the first time Comando is assigned, and nothing in this class sets it back to
    ''' False. Every data method branches on it to pick the helper overload that also receives
    ''' Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False


            ''' <summary>
            ''' These display names are filled only by _SeleccionaProceso from the joined Compania,
            ''' Producto and EstadoIngreso rows, and they are exposed read-only.
            ''' </summary>
            Private _NombreCompania As String
            Private _NombreProducto As String
            Private _NombreEstadoIngreso As String

            ''' <summary>
            ''' Warehouse key. The product queries match it against DocumentoIngreso.IDBodega and
            ''' the distribution queries match it against DistribucionIngreso.IDBodega.
            ''' </summary>
            Private _IDBodega As Long
            ''' <summary>
            ''' FechaInicial and FechaFinal are inclusive bounds on DocumentoIngreso.FechaDocumento
            ''' in _CreaCadenaSeleccionaPorProductoFecha. Both are always appended, so the default
            ''' Date value goes into the SQL when they are not set.
            ''' </summary>
            Private _FechaInicial As Date
            Private _FechaFinal As Date


    ''' <summary>
    ''' Optional origin filter for the two product queries. It is appended only when it differs from
    ''' Nothing.
    ''' </summary>
    Private _IDOrigen As String
    ''' <summary>
    ''' Destination matched against DistribucionIngreso.IDDestino in both distribution queries.
    ''' Unlike IDOrigen, it is always appended.
    ''' </summary>
    Private _IDDestino As String
    ''' <summary>
    ''' Reception key. The breakdown methods and the reception queries use it to pick rows of
    ''' DesgloseIngresoFactura, RecepcionDetIngreso and HistRecepcionDetIngreso.
    ''' </summary>
    Private _IDRecepcionTransporte As String
    ''' <summary>
    ''' Written by _Agrega and _Modifica and loaded by _SeleccionaProceso. A value equal to the
    ''' default Date is written as NULL.
    ''' </summary>
    Private _FechaFabricacion As Date

    ''' <summary>
    ''' Untyped property. Only the setter turns on the command path; reading it has no side effect.
    ''' </summary>
    Public Property Comando()
        Get
            Comando = _Comando
        End Get
        Set(ByVal Value)
            _Comando = Value
            ' Assigning Comando even once, with any value, sends every later call through the
            ' overloads that take the command.
            _EsTransaccion = True
        End Set
    End Property

            ''' <summary>
            ''' Meaningful only after SeleccionaProceso has found a row. Otherwise it keeps whatever
            ''' the last successful load left, or Nothing.
            ''' </summary>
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


            Public ReadOnly Property NombreEstadoIngreso() As String
                Get
                    NombreEstadoIngreso = _NombreEstadoIngreso
                End Get

            End Property


            ''' <summary>
            ''' Has to be set before the product and distribution queries, because they append it
            ''' unconditionally.
            ''' </summary>
            Public Property IDBodega() As Long
                Get
                    IDBodega = _IDBodega
                End Get

                Set(ByVal Value As Long)
                    _IDBodega = Value
                End Set
            End Property

            ''' <summary>
            ''' Read only by the product-and-date query; no other statement here uses the date
            ''' range.
            ''' </summary>
            Public Property FechaInicial() As Date
                Get
                    FechaInicial = _FechaInicial
                End Get
                Set(ByVal Value As Date)
                    _FechaInicial = Value
                End Set
            End Property

            Public Property FechaFinal() As Date
                Get
                    FechaFinal = _FechaFinal
                End Get
                Set(ByVal Value As Date)
                    _FechaFinal = Value
                End Set
            End Property
        
    ''' <summary>
    ''' When left at Nothing, the product queries list documents from every origin.
    ''' </summary>
    Public Property IDOrigen() As String
        Get
            IDOrigen = _IDOrigen
        End Get

        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            IDDestino = _IDDestino
        End Get

        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property

    ''' <summary>
    ''' Serves both as a filter in the breakdown and reception queries and as part of the existence
    ''' test in _AgregaDesglose.
    ''' </summary>
    Public Property IDRecepcionTransporte() As String
        Get
            IDRecepcionTransporte = _IDRecepcionTransporte
        End Get

        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property


    ''' <summary>
    ''' Shadows no inherited value here. The insert, the full update and the single-row load all
    ''' read or write this field.
    ''' </summary>
    Public Property FechaFabricacion() As Date
        Get
            FechaFabricacion = _FechaFabricacion
        End Get
        Set(ByVal Value As Date)
            _FechaFabricacion = Value
        End Set
    End Property
    

    ''' <summary>
    ''' Returns the value as text with each single quote doubled, so it can sit inside a '...' SQL
    ''' literal. Nothing and DBNull both produce a zero-length string. Example: D'Agua becomes
    ''' D''Agua.
    ''' </summary>
    Private Shared Function _Texto(ByVal Valor As Object) As String
        If Valor Is Nothing OrElse IsDBNull(Valor) Then Return ""
        Return CStr(Valor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Accepts CampoOrdena only as a comma-separated list of names built from word characters, dots
    ''' and square brackets, with spaces allowed only around the commas. Accepts TipoOrdena only as
    ''' ASC or DESC in any case after trimming, or left unset. Example: "DI.IDProducto, [P].Nombre"
    ''' passes, but "Nombre DESC" fails because its space is not beside a comma.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' When this returns False, each caller falls back to its own default ORDER BY;
        ' _SeleccionaBusca instead uses no ORDER BY at all.
        If CampoOrdena = Nothing Then Return False
        If Not Regex.IsMatch(CStr(CampoOrdena), "^[\w\.\[\]]+(\s*,\s*[\w\.\[\]]+)*$") Then Return False
        Return TipoOrdena = Nothing OrElse Regex.IsMatch(CStr(TipoOrdena).Trim(), "^(ASC|DESC)$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Builds one INSERT for a complete detail row and runs it. Values are concatenated as literals
    ''' in the same order as the column list, so adding a column needs matching entries in both
    ''' lists.
    ''' </summary>
    Private Sub _Agrega()
        Dim Db
        Dim Cmd As String
        Db = TipoDB("strConnSQL")


        Cmd = "INSERT INTO DetalleIngreso (IDDocumentoIngreso,IDDetalleIngreso,IDCompania,IDProducto,"
        Cmd = Cmd & " IDEstadoIngreso,DocumentoAlternativo,LoteFabricante,LoteProveedor,FacturaOriginal,NumeroPartidaOriginal,FechaFactura,"
        Cmd = Cmd & " FechaCaducidad,CantidadImportada,CantidadPedida,CantidadRecibida,CantidadAduana,Precio,Costo,"
        Cmd = Cmd & " Importe,IVA,IEPS,Observacion,Nota1,Nota2,FechaFabricacion,IDEstadoCalidad,CajaXConjunto,UnidadXCaja)"
        Cmd = Cmd & " VALUES ("
        ' The document key is written as quoted text, while IDDetalleIngreso, IDCompania and
        ' IDEstadoIngreso are written bare with ToString. Those three must therefore render as
        ' numbers for the statement to parse.
        Cmd = Cmd & "'" & _Texto(IDDocumentoIngreso) & "',"
        Cmd = Cmd & IDDetalleIngreso.ToString & ","
        Cmd = Cmd & IDCompania.ToString & ",'"
        Cmd = Cmd & _Texto(IDProducto) & "',"
        Cmd = Cmd & IDEstadoIngreso.ToString & ","
        ' Each optional column becomes NULL when its property equals Nothing. For numeric and date
        ' properties that comparison is true at the type's default, so a Precio of 0 is stored as
        ' NULL rather than 0. IIf evaluates both arms, so the quoted form is built even when NULL
        ' is chosen.
        Cmd = Cmd & IIf(DocumentoAlternativo = Nothing, "NULL", "'" & _Texto(DocumentoAlternativo) & "'") & ","
        Cmd = Cmd & IIf(LoteFabricante = Nothing, "NULL", "'" & _Texto(LoteFabricante) & "'") & ","
        Cmd = Cmd & IIf(LoteProveedor = Nothing, "NULL", "'" & _Texto(LoteProveedor) & "'") & ","
        Cmd = Cmd & IIf(FacturaOriginal = Nothing, "NULL", "'" & _Texto(FacturaOriginal) & "'") & ","

        Cmd = Cmd & IIf(NumeroPartidaOriginal = Nothing, "NULL", NumeroPartidaOriginal.ToString) & ","
        ' Dates are rendered by FormateaFecha. No quotes are added around its result here, so any
        ' quoting has to come from FormateaFecha itself.
        Cmd = Cmd & IIf(FechaFactura = Nothing, "NULL", FormateaFecha(FechaFactura)) & ","
        Cmd = Cmd & IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & ","
        Cmd = Cmd & IIf(CantidadImportada = Nothing, "NULL", CantidadImportada.ToString) & ","
        ' CantidadPedida is the only quantity without a NULL branch, so a value of 0 is written as
        ' 0.
        Cmd = Cmd & CantidadPedida.ToString & ","
        Cmd = Cmd & IIf(CantidadRecibida = Nothing, "NULL", CantidadRecibida.ToString) & ","
        Cmd = Cmd & IIf(CantidadAduana = Nothing, "NULL", CantidadAduana.ToString) & ","
        Cmd = Cmd & IIf(Precio = Nothing, "NULL", Precio.ToString) & ","
        Cmd = Cmd & IIf(Costo = Nothing, "NULL", Costo.ToString) & ","
        Cmd = Cmd & IIf(Importe = Nothing, "NULL", Importe.ToString) & ","
        Cmd = Cmd & IIf(IVA = Nothing, "NULL", IVA.ToString) & ","
        Cmd = Cmd & IIf(IEPS = Nothing, "NULL", IEPS.ToString) & ","
        Cmd = Cmd & IIf(Observacion = Nothing, "NULL", "'" & _Texto(Observacion) & "'") & ","
        Cmd = Cmd & IIf(Nota1 = Nothing, "NULL", "'" & _Texto(Nota1) & "'") & ","
        Cmd = Cmd & IIf(Nota2 = Nothing, "NULL", "'" & _Texto(Nota2) & "'") & ","
        Cmd = Cmd & IIf(FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion)) & ","
        Cmd = Cmd & IIf(IDEstadoCalidad = Nothing, "NULL", "'" & _Texto(IDEstadoCalidad) & "'") & ","
        Cmd = Cmd & IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","
        Cmd = Cmd & IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString) & ")"

        ' Every data method uses this same dispatch: when a command is set, the helper receives it
        ' too. Err and ErrorStr are then copied, so callers read the outcome from this object
        ' rather than from an exception.
        If _EsTransaccion Then
            Db.EjecutaDB(Cmd, Comando)
        Else
            Db.EjecutaDB(Cmd)
        End If
        ' Copying happens after every run, so _Err always reflects this statement and not an
        ' earlier one.
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes exactly one detail line, identified by its two-part key. The statement affects no
    ''' other table.
    ''' </summary>
    Private Sub _Elimina()
        Dim Db
        Dim Cmd As String
        Db = TipoDB("strConnSQL")

        Cmd = "DELETE FROM DetalleIngreso"
        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND   IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If _EsTransaccion Then
            Db.EjecutaDB(Cmd, Comando)
        Else
            Db.EjecutaDB(Cmd)
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites every editable column of one detail line from the current properties, following the
    ''' same Nothing-to-NULL rule as _Agrega. The key columns appear only in the WHERE clause.
    ''' </summary>
    Private Sub _Modifica()

        Dim Db
        Dim Cmd As String
        Db = TipoDB("strConnSQL")

        ' Unlike _Agrega, this statement does not set DocumentoAlternativo, Importe, IVA, IEPS or
        ' IDEstadoCalidad, so those columns keep their stored values.
        Cmd = "UPDATE DetalleIngreso SET "
        Cmd = Cmd & " IDCompania= " & IDCompania.ToString & ","
        Cmd = Cmd & " IDProducto = '" & _Texto(IDProducto) & "',"
        Cmd = Cmd & " IDEstadoIngreso = " & IDEstadoIngreso.ToString & ","
        Cmd = Cmd & " LoteFabricante = " & IIf(LoteFabricante = Nothing, "NULL", "'" & _Texto(LoteFabricante) & "'") & ","
        Cmd = Cmd & " LoteProveedor = " & IIf(LoteProveedor = Nothing, "NULL", "'" & _Texto(LoteProveedor) & "'") & ","
        Cmd = Cmd & " FacturaOriginal = " & IIf(FacturaOriginal = Nothing, "NULL", "'" & _Texto(FacturaOriginal) & "'") & ","
        Cmd = Cmd & " NumeroPartidaOriginal = " & IIf(NumeroPartidaOriginal = Nothing, "NULL", NumeroPartidaOriginal.ToString) & ","
        Cmd = Cmd & " FechaFactura = " & IIf(FechaFactura = Nothing, "NULL", FormateaFecha(FechaFactura)) & ","
        Cmd = Cmd & " FechaCaducidad = " & IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & ","
        Cmd = Cmd & " CantidadImportada = " & IIf(CantidadImportada = Nothing, "NULL", CantidadImportada.ToString) & ","
        Cmd = Cmd & " CantidadPedida = " & CantidadPedida.ToString & ","
        Cmd = Cmd & " CantidadRecibida = " & IIf(CantidadRecibida = Nothing, "NULL", CantidadRecibida.ToString) & ","
        Cmd = Cmd & " CantidadAduana= " & IIf(CantidadAduana = Nothing, "NULL", CantidadAduana.ToString) & ","
        Cmd = Cmd & " Precio = " & IIf(Precio = Nothing, "NULL", Precio.ToString) & ","
        Cmd = Cmd & " Costo = " & IIf(Costo = Nothing, "NULL", Costo.ToString) & ","

        Cmd = Cmd & " Observacion = " & IIf(Observacion = Nothing, "NULL", "'" & _Texto(Observacion) & "'") & ","
        Cmd = Cmd & " Nota1 = " & IIf(Nota1 = Nothing, "NULL", "'" & _Texto(Nota1) & "'") & ","
        Cmd = Cmd & " Nota2 = " & IIf(Nota2 = Nothing, "NULL", "'" & _Texto(Nota2) & "'") & ","
        Cmd = Cmd & " FechaFabricacion = " & IIf(FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion)) & ","
        Cmd = Cmd & " CajaXConjunto = " & IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","
        Cmd = Cmd & " UnidadXCaja = " & IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString)

        ' Key filter for the update. Leaving either key part unset makes the statement aim at a
        ' different line.
        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If _EsTransaccion Then
            Db.EjecutaDB(Cmd, Comando)
        Else
            Db.EjecutaDB(Cmd)
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

    End Sub


    ''' <summary>
    ''' Returns an UPDATE that touches only the column or columns chosen by TipoModificacion, always
    ''' keyed by IDDocumentoIngreso and IDDetalleIngreso. The General cases overwrite a quantity
    ''' with the property value. Importada, Pedida, Recibida, Aduana and RecibidaAduana instead add
    ''' the property value to what is stored. Example for Recibida with CantidadRecibida = 15: the
    ''' column becomes FtoCampoCantidad("CantidadRecibida") + 15, evaluated on the server.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim Cmd As String
        Cmd = "UPDATE DetalleIngreso SET "
        Select Case TipoModificacion
            Case TipoModificacion.GeneralImportada
                ' These cases have no NULL branch, so a property at its default writes 0.
                Cmd = Cmd & " CantidadImportada = " & CantidadImportada.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.GeneralPedida
                Cmd = Cmd & " CantidadPedida = " & CantidadPedida.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.GeneralRecibida
                Cmd = Cmd & " CantidadRecibida = " & CantidadRecibida.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.GeneralAduana
                Cmd = Cmd & " CantidadAduana = " & CantidadAduana.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.Importada
                ' The left operand comes from FtoCampoCantidad rather than the bare column. The
                ' Pedida case below instead adds to the CantidadPedida column directly.
                Cmd = Cmd & " CantidadImportada = " & FtoCampoCantidad("CantidadImportada") & " + " & CantidadImportada.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.Pedida
                Cmd = Cmd & " CantidadPedida = CantidadPedida + " & CantidadPedida.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.Recibida
                Cmd = Cmd & " CantidadRecibida = " & FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.Aduana
                Cmd = Cmd & " CantidadAduana = " & FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.RecibidaAduana
                ' Received and customs quantities are raised in a single statement, so both
                ' increments are applied by one execution.
                Cmd = Cmd & " CantidadRecibida = " & FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString & ","
                Cmd = Cmd & " CantidadAduana = " & FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            ' Sets only the state key. The state name shown by the other queries comes from the
            ' EstadoIngreso join.
            Case TipoModificacion.EstadoIngreso
                Cmd = Cmd & " IDEstadoIngreso = " & IDEstadoIngreso.ToString
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case TipoModificacion.FacturaOriginal
                Cmd = Cmd & " FacturaOriginal = '" & _Texto(FacturaOriginal) & "'"
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            ' Writes the invoice fields as quoted text and bare numbers with no NULL handling.
            ' Unset text therefore becomes a zero-length string through _Texto, and unset amounts
            ' become 0.
            Case TipoModificacion.DatosFacturaOriginal
                Cmd = Cmd & " DocumentoAlternativo = '" & _Texto(DocumentoAlternativo) & "',"
                Cmd = Cmd & " FacturaOriginal = '" & _Texto(FacturaOriginal) & "',"
                Cmd = Cmd & " Importe = " & Importe.ToString & ","
                Cmd = Cmd & " IVA = " & IVA.ToString & ","
                Cmd = Cmd & " IEPS = " & IEPS.ToString & ","
                Cmd = Cmd & " Nota1 = '" & _Texto(Nota1) & "'"
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        End Select
        Return Cmd
    End Function

    ''' <summary>
    ''' Runs the single-purpose UPDATE built above. Cmd starts as Nothing, and appending to it
    ''' yields just the returned string.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As TipoModificacion)

        Dim Db
        Dim Cmd As String
        Db = TipoDB("strConnSQL")

        Cmd += _CreaCadenaModificacion(TipoModificacion)

        If _EsTransaccion Then
            Db.EjecutaDB(Cmd, Comando)
        Else
            Db.EjecutaDB(Cmd)
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every detail line of IDDocumentoIngreso with its company, product and state names.
    ''' Peso and Volumen are the product's unit weight or volume times CantidadAduana, with each
    ''' NULL counted as 0. Example: Peso 2.5 with CantidadAduana 4 gives 10, and a NULL
    ''' CantidadAduana gives 0.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim Db
        Dim Ds As DataSet
        Dim Cmd As String
        Db = TipoDB("strConnSQL")

        'Sentencia principal para el acceso a los datos 

        Cmd = "SELECT  DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDProducto, P.Nombre AS NombreProducto, DI.IDEstadoIngreso, "
        ' Because Compania, Producto and EstadoIngreso are inner-joined, a line without a match in
        ' any of them is left out.
        Cmd += " EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, "
        Cmd += " DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, DI.CantidadRecibida, DI.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, "
        Cmd += " DI.Observacion, DI.Nota1, DI.Nota2, ISNULL(P.Peso, 0) * ISNULL(DI.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DI.CantidadAduana, 0) AS Volumen, "
        Cmd += " DI.FechaFabricacion, DI.IDEstadoCalidad"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso"

        ' Filters on the document key alone, so every line of the document comes back.
        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"


        ' This Or does not short-circuit, but both operands are plain comparisons. Any missing or
        ' rejected sort setting produces the key order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso"
        Else
            ' This branch is reached only after _OrdenValido has passed, so the text is limited to
            ' the names and direction its patterns allow.
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso")
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Shared SELECT for the pending and state queries. It matches _Selecciona but adds CS.Pesar,
    ''' P.EAN13, CajaXConjunto and UnidadXCaja. CriterioSurtido is left-joined, so products without
    ''' a criterion still appear with a NULL Pesar. Callers append more AND terms and an ORDER BY,
    ''' so this string has to end with the WHERE clause.
    ''' </summary>
    Private Function _SqlSelecciona(ByVal cadOuter As String) As String

        Dim Cmd As String

        Cmd = "SELECT  DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDProducto, P.Nombre AS NombreProducto, DI.IDEstadoIngreso, "
        Cmd += " EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, "
        Cmd += " DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, DI.CantidadRecibida, DI.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, "
        Cmd += " DI.Observacion, DI.Nota1, DI.Nota2, CS.Pesar, P.EAN13, ISNULL(P.Peso, 0) * ISNULL(DI.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) "
        Cmd += " * ISNULL(DI.CantidadAduana, 0) AS Volumen, DI.FechaFabricacion, DI.IDEstadoCalidad, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso LEFT OUTER JOIN"
        Cmd += " CriterioSurtido AS CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto"

        Cmd = Cmd & " WHERE DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"

        ' A zero or unset IDDetalleIngreso skips this filter and returns every line of the
        ' document.
        If IDDetalleIngreso <> Nothing Then
            Cmd = Cmd & " AND DI.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        End If

        Return Cmd
    End Function

    ''' <summary>
    ''' Narrows the shared query to lines whose IDEstadoIngreso is 1 or 2, then applies the sort.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPendientes(ByVal cadOuter As String) As String

        Dim Cmd As String

        Cmd = _SqlSelecciona(cadOuter)

        ' Appended after the optional line filter and before the ORDER BY, which keeps the SQL
        ' clause order valid.
        Cmd = Cmd & " AND DI.IDEstadoIngreso IN (1,2)"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY IDDocumentoIngreso,IDDetalleIngreso"
        Else
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cmd
    End Function

    ''' <summary>
    ''' Adds a state filter only when IDEstadoIngreso is set. With the state at 0 or unset, the
    ''' result is every line of the document.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaEstadoIngreso(ByVal cadOuter As String) As String
        Dim Cmd As String

        Cmd = _SqlSelecciona(cadOuter)
        If IDEstadoIngreso <> Nothing Then
            Cmd = Cmd & " AND DI.IDEstadoIngreso = " & IDEstadoIngreso.ToString
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY IDDocumentoIngreso,IDDetalleIngreso"
        Else
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return Cmd
    End Function

    'Seleciona la lista de documentos que contienen el producto que este buscando 
    Private Function _CreaCadenaSeleccionaPorProductoFecha()
        ' Lists documents in warehouse IDBodega that have a line for the given company and product
        ' with ordered quantity above zero, state 1 or 2, and FechaDocumento between FechaInicial
        ' and FechaFinal inclusive. CantidadPorRecibir is CantidadPedida minus CantidadRecibida,
        ' reading NULL as 0. Example: ordered 100 with received NULL gives 100, and with received
        ' 30 gives 70. The GROUP BY lists every selected column, so identical rows collapse into
        ' one.
        Dim Cmd As String
        ' Cmd starts as Nothing, so this += yields the literal with its leading space.
        Cmd += " SELECT  DI.IDDocumentoIngreso, D.IDOrigen, O.Nombre, DI.CantidadPedida, ISNULL(DI.CantidadRecibida, 0) AS CantidadRecibida, ISNULL(DI.CantidadAduana, 0) "
        Cmd += " AS CantidadAduana, DI.CantidadPedida - ISNULL(DI.CantidadRecibida, 0) AS CantidadPorRecibir, D.FechaDocumento, D.FechaInicio, D.FechaFin, DI.CajaXConjunto, "
        Cmd += " DI.UnidadXCaja"
        Cmd += " FROM DocumentoIngreso AS D INNER JOIN"
        Cmd += " DetalleIngreso AS DI ON D.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        Cmd += " Origen AS O ON D.IDOrigen = O.IDOrigen"
        Cmd += " WHERE DI.CantidadPedida > 0"
        Cmd += " AND DI.IDEstadoIngreso IN (1,2)"
        ' IDBodega, IDCompania, IDProducto and both dates are always appended, so they must be set
        ' before the call. Only IDOrigen is optional.
        Cmd = Cmd & " AND D.IDBodega =" & IDBodega.ToString
        If IDOrigen <> Nothing Then
            Cmd = Cmd & " AND D.IDOrigen = '" & _Texto(IDOrigen) & "'"
        End If
        ' Dates are compared with >= and <=, so documents dated exactly on either bound are
        ' included.
        Cmd = Cmd & " AND D.FechaDocumento >= " & FormateaFecha(FechaInicial)
        Cmd = Cmd & " AND D.FechaDocumento <= " & FormateaFecha(FechaFinal)
        Cmd = Cmd & " AND DI.IDCompania = " & IDCompania.ToString
        Cmd = Cmd & " AND DI.IDProducto = '" & _Texto(IDProducto) & "'"
        ' The GROUP BY comes after all WHERE terms and before the ORDER BY, so new filters have to
        ' be inserted above it.
        Cmd += " GROUP BY DI.IDDocumentoIngreso, D.IDOrigen, O.Nombre, DI.CantidadPedida, DI.CantidadRecibida,"
        Cmd += " DI.CantidadAduana, D.FechaDocumento, D.FechaInicio, D.FechaFin, DI.CajaXConjunto, DI.UnidadXCaja"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY DI.IDDocumentoIngreso"
        Else
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return Cmd
    End Function

    'Seleccion de los documentos que tengan el producto 
    Private Function _CreaCadenaSeleccionaPorProducto()
        ' Same as the date-bounded query above, but without the FechaDocumento range and without
        ' CajaXConjunto and UnidadXCaja. The other filters and the CantidadPorRecibir arithmetic
        ' are unchanged.
        Dim Cmd As String
        Cmd += " SELECT DI.IDDocumentoIngreso, D.IDOrigen, O.Nombre, DI.CantidadPedida, ISNULL(DI.CantidadRecibida, 0) AS CantidadRecibida, ISNULL(DI.CantidadAduana, 0) "
        Cmd += " AS CantidadAduana, DI.CantidadPedida - ISNULL(DI.CantidadRecibida, 0) AS CantidadPorRecibir, D.FechaDocumento, D.FechaInicio, D.FechaFin"
        Cmd += " FROM DocumentoIngreso AS D INNER JOIN"
        Cmd += " DetalleIngreso AS DI ON D.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        Cmd += " Origen AS O ON D.IDOrigen = O.IDOrigen"
        Cmd += " WHERE DI.CantidadPedida > 0"
        Cmd += " AND DI.IDEstadoIngreso IN (1,2)"
        Cmd = Cmd & " AND D.IDBodega =" & IDBodega.ToString
        If IDOrigen <> Nothing Then
            Cmd = Cmd & " AND D.IDOrigen = '" & _Texto(IDOrigen) & "'"
        End If
        Cmd = Cmd & " AND DI.IDCompania = " & IDCompania.ToString
        Cmd = Cmd & " AND DI.IDProducto = '" & _Texto(IDProducto) & "'"
        Cmd += " GROUP BY DI.IDDocumentoIngreso, D.IDOrigen, O.Nombre, DI.CantidadPedida, DI.CantidadRecibida,"
        Cmd += " DI.CantidadAduana, D.FechaDocumento, D.FechaInicio, D.FechaFin"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY DI.IDDocumentoIngreso"
        Else
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return Cmd
    End Function

    'Consulta para los pendientes de recepción por factura
    Private Function _CreaCadenaSeleccionaPendientesRF() As String

        ' Builds the lines of one document in state 1 or 2. NombreProducto joins the product key,
        ' three spaces and the product name. Example: key A10 with name Caja gives "A10   Caja".
        ' There is no ORDER BY, so row order is left to the server.
        Dim Cmd As String

        Cmd = " SELECT  P.IDProducto + '   ' + P.Nombre AS NombreProducto, DI.IDProducto, DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, "
        Cmd = Cmd & " DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.CantidadImportada, DI.CantidadPedida, "
        Cmd = Cmd & " DI.CantidadRecibida, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd = Cmd & " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd = Cmd & " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd = Cmd & " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd = Cmd & " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso"
        Cmd = Cmd & " WHERE DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND DI.IDEstadoIngreso IN (1,2)"

        Return Cmd
    End Function

    ''' <summary>
    ''' Returns the document's lines restricted to one destination and one warehouse in
    ''' DistribucionIngreso. The pedida, recibida and aduana quantities, and so Peso and Volumen,
    ''' come from the distribution row rather than from DetalleIngreso. Because of the inner join, a
    ''' line with no distribution row for that destination is left out.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDistribucionIngreso() As String

        Dim Cmd As String

        Cmd = "SELECT  DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDProducto, P.Nombre AS NombreProducto, DI.IDEstadoIngreso, "
        Cmd += " EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, "
        Cmd += " DI.FechaCaducidad, DI.CantidadImportada, DIn.CantidadPedida, DIn.CantidadRecibida, DIn.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, "
        Cmd += " DI.Observacion, DI.Nota1, DI.Nota2, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DIn.CantidadAduana, 0) "
        Cmd += " AS Volumen, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        Cmd += " DistribucionIngreso AS DIn ON DI.IDDocumentoIngreso = DIn.IDDocumentoIngreso AND DI.IDDetalleIngreso = DIn.IDDetalleIngreso"

        Cmd = Cmd & " WHERE DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        ' IDDestino and IDBodega are always appended, so both must be set before the call.
        Cmd = Cmd & " AND DIn.IDDestino = '" & _Texto(IDDestino) & "'"
        Cmd = Cmd & " AND DIn.IDBodega = " & IDBodega.ToString

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY DI.IDDocumentoIngreso, DI.IDDetalleIngreso"
        Else
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cmd

    End Function

    'cons. distribucion, ingreso, ingreso recibido
    Private Function _SqlSeleccionaDI(ByVal cadOuter As String) As String

        ' Distribution counterpart of _SqlSelecciona. It has the same extra columns, takes its
        ' quantities from DistribucionIngreso and is filtered by IDDestino and IDBodega. It ends
        ' at the WHERE clause so _CreaCadenaSeleccionaEstadoIngresoDI can append to it.
        Dim Cmd As String

        Cmd = "SELECT  DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDProducto, P.Nombre AS NombreProducto, DI.IDEstadoIngreso, "
        Cmd += " EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, "
        Cmd += " DI.FechaCaducidad, DI.CantidadImportada, DIn.CantidadPedida, DIn.CantidadRecibida, DIn.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, "
        Cmd += " DI.Observacion, DI.Nota1, DI.Nota2, CS.Pesar, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DIn.CantidadAduana, 0) "
        Cmd += " AS Volumen, DI.FechaFabricacion, DI.IDEstadoCalidad, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso LEFT OUTER JOIN"
        Cmd += " CriterioSurtido AS CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto INNER JOIN"
        Cmd += " DistribucionIngreso AS DIn ON DI.IDDocumentoIngreso = DIn.IDDocumentoIngreso AND DI.IDDetalleIngreso = DIn.IDDetalleIngreso"

        Cmd = Cmd & " WHERE DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND DIn.IDDestino = '" & _Texto(IDDestino) & "'"
        Cmd = Cmd & " AND DIn.IDBodega = " & IDBodega.ToString

        Return Cmd
    End Function

    ''' <summary>
    ''' Applies the optional state filter and the sort to the distribution query, under the same
    ''' rules as _CreaCadenaSeleccionaEstadoIngreso.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaEstadoIngresoDI(ByVal cadOuter As String) As String
        Dim Cmd As String

        Cmd = _SqlSeleccionaDI(cadOuter)
        If IDEstadoIngreso <> Nothing Then
            Cmd = Cmd & " AND DI.IDEstadoIngreso = " & IDEstadoIngreso.ToString
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY DI.IDDocumentoIngreso,DI.IDDetalleIngreso"
        Else
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return Cmd
    End Function


    ''' <summary>
    ''' Returns one row per received record of each line in the document, joined to
    ''' DetalleIngresoRecibido. A line received into two quality states or two warehouses therefore
    ''' appears twice. The received and customs quantities come from DetalleIngresoRecibido.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorDocumentoRecibido() As String
        Dim Cmd As String

        Cmd = "SELECT DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega, DI.IDCompania, DI.IDProducto, DI.IDEstadoIngreso, DI.DocumentoAlternativo, "
        Cmd += " DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, "
        Cmd += " DIR.CantidadRecibida, DIR.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, DI.Observacion, DI.Nota1, DI.Nota2, DI.CajaXConjunto, "
        Cmd += " DI.UnidadXCaja"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " DetalleIngresoRecibido AS DIR ON DI.IDDocumentoIngreso = DIR.IDDocumentoIngreso AND DI.IDDetalleIngreso = DIR.IDDetalleIngreso"

        Cmd = Cmd & " WHERE DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        ' The sort is fixed and ignores CampoOrdena and TipoOrdena.
        Cmd = Cmd & " ORDER BY DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega"

        Return Cmd
    End Function


    ''' <summary>
    ''' Like the received-record query, but also joined to DesgloseIngresoFactura for
    ''' IDRecepcionTransporte. The invoice, alternative document, quantities, Importe, IVA, IEPS and
    ''' Nota1 come from the breakdown row.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorDocumentoDesglose() As String
        Dim Cmd As String
        Cmd = "SELECT DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega,"
        Cmd = Cmd & " DI.IDCompania, DI.IDProducto, DI.IDEstadoIngreso, DE.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor,"
        Cmd = Cmd & " DE.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, DI.FechaCaducidad,DI.CantidadImportada, "
        Cmd = Cmd & " DI.CantidadPedida, DE.CantidadRecibida, DE.CantidadAduana,DI.Precio, DI.Costo, DE.Importe, DE.IVA,"
        Cmd = Cmd & " DE.IEPS, DI.Observacion, DE.Nota1, DI.Nota2, DI.CajaXConjunto,DI.UnidadXCaja FROM DetalleIngreso DI, DetalleIngresoRecibido DIR, "
        ' The tables are listed with commas and joined by conditions in the WHERE clause, which
        ' acts as inner joins. Lines with no breakdown row for the reception are left out.
        Cmd = Cmd & " DesgloseIngresoFactura DE WHERE  DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND DE.IDRecepcionTransporte='" & _Texto(IDRecepcionTransporte) & "'"
        Cmd = Cmd & " AND DI.IDDocumentoIngreso = DIR.IDDocumentoIngreso AND DI.IDDetalleIngreso = DIR.IDDetalleIngreso "
        Cmd = Cmd & " AND DI.IDDocumentoIngreso = DE.IDDocumentoIngreso AND DI.IDDetalleIngreso = DE.IDDetalleIngreso "
        Cmd = Cmd & " ORDER BY DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega"
        Return Cmd
    End Function


    ''' <summary>
    ''' Combines received records whose reception quantities come from RecepcionDetIngreso with
    ''' those from HistRecepcionDetIngreso, for the same document and IDRecepcionTransporte.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorRecepcionRecibido() As String
        Dim Cmd As String

        Cmd = "SELECT DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega, DI.IDCompania, DI.IDProducto, DI.IDEstadoIngreso, DI.DocumentoAlternativo, "
        Cmd = Cmd & " DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, "
        Cmd = Cmd & " R.CantidadRecibida, R.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, DI.Observacion, DI.Nota1, DI.Nota2, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd = Cmd & " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd = Cmd & " DetalleIngresoRecibido AS DIR ON DI.IDDocumentoIngreso = DIR.IDDocumentoIngreso AND DI.IDDetalleIngreso = DIR.IDDetalleIngreso INNER JOIN"
        Cmd = Cmd & " RecepcionDetIngreso AS R ON DI.IDDocumentoIngreso = R.IDDocumentoIngreso AND DI.IDDetalleIngreso = R.IDDetalleIngreso"
        Cmd = Cmd & " WHERE DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND R.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND R.IDRecepcionTransporte = '" & _Texto(IDRecepcionTransporte) & "'"
        ' UNION drops rows that are identical in both halves. The single ORDER BY at the end sorts
        ' the combined result.
        Cmd = Cmd & " UNION"
        Cmd = Cmd & " SELECT DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega, DI.IDCompania, DI.IDProducto, DI.IDEstadoIngreso, DI.DocumentoAlternativo, "
        Cmd = Cmd & " DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, "
        Cmd = Cmd & " R.CantidadRecibida, R.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, DI.Observacion, DI.Nota1, DI.Nota2, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd = Cmd & " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd = Cmd & " DetalleIngresoRecibido AS DIR ON DI.IDDocumentoIngreso = DIR.IDDocumentoIngreso AND DI.IDDetalleIngreso = DIR.IDDetalleIngreso INNER JOIN"
        Cmd = Cmd & " HistRecepcionDetIngreso AS R ON DI.IDDocumentoIngreso = R.IDDocumentoIngreso AND DI.IDDetalleIngreso = R.IDDetalleIngreso"
        Cmd = Cmd & " WHERE DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND R.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND R.IDRecepcionTransporte = '" & _Texto(IDRecepcionTransporte) & "'"
        Cmd = Cmd & " ORDER BY DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega"

        Return Cmd
    End Function


    ''' <summary>
    ''' Returns every line of the document with company, product and state names and the invoice
    ''' columns. It filters on IDDocumentoIngreso only and has no ORDER BY.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDatosXFacturaOriginal() As String

        Dim Cmd As String


        Cmd = "SELECT DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDProducto, P.Nombre AS NombreProducto, DI.IDEstadoIngreso, "
        Cmd += " EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, "
        Cmd += " DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, DI.CantidadRecibida, DI.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, "
        Cmd += " DI.Observacion, DI.Nota1, DI.Nota2, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso"

        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"

        Return Cmd
    End Function


    ''' <summary>
    ''' Maps an OpcionConsulta to its builder. An option not listed here leaves Cmd as Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim Cmd As String

        Select Case OpcionConsulta

            Case OpcionConsulta.SeleccionaPendientes
                Cmd = _CreaCadenaSeleccionaPendientes(cadOuter)

            Case OpcionConsulta.SeleccionaEstadoIngreso
                Cmd = _CreaCadenaSeleccionaEstadoIngreso(cadOuter)

            Case OpcionConsulta.SeleccionaPorProductoFecha
                Cmd = _CreaCadenaSeleccionaPorProductoFecha()

            Case OpcionConsulta.SeleccionaPorProducto
                Cmd = _CreaCadenaSeleccionaPorProducto()

            Case OpcionConsulta.SeleccionaPendientesRF
                Cmd = _CreaCadenaSeleccionaPendientesRF()

            Case OpcionConsulta.SeleccionaDistribucionIngreso
                Cmd = _CreaCadenaSeleccionaDistribucionIngreso()

            Case OpcionConsulta.SeleccionaEstadoIngresoDI
                Cmd = _CreaCadenaSeleccionaEstadoIngresoDI(cadOuter)

            Case OpcionConsulta.SeleccionaPorDocumentoRecibido
                Cmd = _CreaCadenaSeleccionaPorDocumentoRecibido()
            Case OpcionConsulta.SeleccionaPorRecepcionRecibido
                Cmd = _CreaCadenaSeleccionaPorRecepcionRecibido()
            Case OpcionConsulta.SeleccionaDatosXFacturaOriginal
                Cmd = _CreaCadenaSeleccionaDatosXFacturaOriginal()

            Case OpcionConsulta.SeleccionaPorDocumentoDesglose
                Cmd = _CreaCadenaSeleccionaPorDocumentoDesglose()

        End Select
        Return Cmd
    End Function


    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta and returns a DataSet whose table is named
    ''' DetalleIngreso. The parameter is an Integer, so the enum arrives as its numeric value and
    ''' _CreaCondicion compares it against the OpcionConsulta members.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet


        Dim Db
        Dim Ds As DataSet
        Dim Cmd As String
        Dim cadOuter As String
        Db = TipoDB("strConnSQL")
        ' cadOuter comes from the inherited CadenaOuter and is passed to the builders that take
        ' it.
        cadOuter = CadenaOuter()

        'Sentencia principal para el acceso a los datos 

        Cmd += _CreaCondicion(OpcionConsulta, cadOuter)

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Fetches the single line named by IDDocumentoIngreso and IDDetalleIngreso with its joined
    ''' names. Because of the inner joins, a line whose company, product or state has no match is
    ''' not returned, and _SeleccionaProceso then reports it as missing.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Db
        Dim Ds As DataSet
        Dim Cmd As String

        Db = TipoDB("strConnSQL")

        Cmd = "SELECT DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDProducto, P.Nombre AS NombreProducto, DI.IDEstadoIngreso, "
        Cmd += " EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, "
        Cmd += " DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, DI.CantidadRecibida, DI.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, "
        Cmd += " DI.Observacion, DI.Nota1, DI.Nota2, DI.FechaFabricacion, DI.IDEstadoCalidad, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso"

        ' Both key parts are needed, so the result has at most the rows for that one line.
        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso")
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return Ds

    End Function


    ''' <summary>
    ''' Searches the document's lines using LEFT JOINs, so lines without a matching company,
    ''' product, state, unit or quality row still appear with NULL names. It also returns
    ''' IDUnidadMedidaIngreso and the quality state name.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim Db
        Dim Ds As DataSet
        Dim Cmd As String

        Db = TipoDB("strConnSQL")

        Cmd = "SELECT IDDocumentoIngreso,IDDetalleIngreso,DI.IDCompania,C.Nombre NombreCompania,"
        Cmd += " DI.IDProducto, P.Nombre NombreProducto,DI.IDEstadoIngreso, EI.Nombre NombreEstadoIngreso,"
        Cmd += " DocumentoAlternativo,LoteFabricante,LoteProveedor,FacturaOriginal,NumeroPartidaOriginal,FechaFactura,FechaCaducidad,"
        Cmd += " CantidadImportada,CantidadPedida,CantidadRecibida,CantidadAduana,Precio,Costo,Importe,IVA,IEPS,"
        Cmd += " DI.Observacion,DI.Nota1,DI.Nota2, DI.CajaXConjunto, DI.UnidadXCaja, UP.IDUnidadMedidaIngreso, DI.IDEstadoCalidad, EC.Nombre EstadoCalidad"
        Cmd += " FROM DetalleIngreso DI"
        Cmd += " LEFT JOIN Compania C ON DI.IDCompania = C.IDCompania"
        Cmd += " LEFT JOIN Producto P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        Cmd += " LEFT JOIN EstadoIngreso EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso"
        Cmd += " LEFT JOIN UnidadProducto UP ON UP.IDUnidadProducto = P.IDUnidadProducto"
        Cmd += " LEFT JOIN EstadoCalidad EC ON EC.IDEstadoCalidad = DI.IDEstadoCalidad"
        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"

        ' CampoBusca chooses which column ValorBusca filters, and only IDDocumentoIngreso is
        ' handled, as a prefix match. Example: ValorBusca "IN-0" matches keys starting with IN-0.
        ' Any other CampoBusca adds no condition.
        Select Case CampoBusca
            Case "IDDocumentoIngreso"
                Cmd = Cmd & " AND IDDocumentoIngreso LIKE '" & _Texto(ValorBusca) & "%'"
        End Select

        ' There is no default order here. Without a valid CampoOrdena the rows come back unsorted,
        ' and an unset TipoOrdena leaves the direction at the server's default.
        If CampoOrdena <> Nothing AndAlso _OrdenValido() Then
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Returns DISTINCT rows holding only the document's line quantities and invoice, with no
    ''' joins.
    ''' </summary>
    Private Function _SeleccionaBuscaDesglose() As DataSet
        Dim Db
        Dim Ds As DataSet
        Dim Cmd As String

        Db = TipoDB("strConnSQL")

        Cmd = "SELECT distinct DI.IDDocumentoIngreso,DI.IDDetalleIngreso,DI.CantidadPedida,DI.CantidadRecibida,DI.FacturaOriginal,"
        Cmd += "DI.CantidadAduana FROM DetalleIngreso DI"
        Cmd += " WHERE "
        Cmd = Cmd & "DI.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"


        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Loads the line named by the key into this object's properties, so IDDocumentoIngreso and
    ''' IDDetalleIngreso must be set first. If no row comes back, _Err becomes True with a message
    ''' naming both keys, and the properties keep their previous values.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet
        Dim Dt As DataTable

        ' A helper error leaves _Err True, so the whole load is skipped and only the cleanup below
        ' runs.
        Ds = _SeleccionaLlave()

        If Not _Err Then
            Dt = Ds.Tables(0)
            ' Only the first row is read; the key query can match at most one line.
            If Dt.Rows.Count > 0 Then
                IDDocumentoIngreso = Dt.Rows(0).Item("IDDocumentoIngreso")
                IDDetalleIngreso = Dt.Rows(0).Item("IDDetalleIngreso")
                IDCompania = Dt.Rows(0).Item("IDCompania")
                _NombreCompania = Dt.Rows(0).Item("NombreCompania")
                IDProducto = Dt.Rows(0).Item("IDProducto")
                _NombreProducto = Dt.Rows(0).Item("NombreProducto")
                IDEstadoIngreso = Dt.Rows(0).Item("IDEstadoIngreso")
                _NombreEstadoIngreso = Dt.Rows(0).Item("NombreEstadoIngreso")
                ' A NULL column assigns Nothing, which for numeric and date properties means the
                ' type's default. After loading, a 0 cannot be told apart from NULL, and _Agrega
                ' and _Modifica write such defaults back as NULL.
                DocumentoAlternativo = IIf(Dt.Rows(0).IsNull("DocumentoAlternativo"), Nothing, Dt.Rows(0).Item("DocumentoAlternativo"))
                LoteFabricante = IIf(Dt.Rows(0).IsNull("LoteFabricante"), Nothing, Dt.Rows(0).Item("LoteFabricante"))
                LoteProveedor = IIf(Dt.Rows(0).IsNull("LoteProveedor"), Nothing, Dt.Rows(0).Item("LoteProveedor"))
                FacturaOriginal = IIf(Dt.Rows(0).IsNull("FacturaOriginal"), Nothing, Dt.Rows(0).Item("FacturaOriginal"))
                NumeroPartidaOriginal = IIf(Dt.Rows(0).IsNull("NumeroPartidaOriginal"), Nothing, Dt.Rows(0).Item("NumeroPartidaOriginal"))
                FechaFactura = IIf(Dt.Rows(0).IsNull("FechaFactura"), Nothing, Dt.Rows(0).Item("FechaFactura"))
                FechaCaducidad = IIf(Dt.Rows(0).IsNull("FechaCaducidad"), Nothing, Dt.Rows(0).Item("FechaCaducidad"))
                CantidadImportada = IIf(Dt.Rows(0).IsNull("CantidadImportada"), Nothing, Dt.Rows(0).Item("CantidadImportada"))
                ' CantidadPedida is read without a NULL check. This matches _Agrega and _Modifica,
                ' which never write NULL to that column.
                CantidadPedida = Dt.Rows(0).Item("CantidadPedida")
                CantidadRecibida = IIf(Dt.Rows(0).IsNull("CantidadRecibida"), Nothing, Dt.Rows(0).Item("CantidadRecibida"))
                CantidadAduana = IIf(Dt.Rows(0).IsNull("CantidadAduana"), Nothing, Dt.Rows(0).Item("CantidadAduana"))
                Precio = IIf(Dt.Rows(0).IsNull("Precio"), Nothing, Dt.Rows(0).Item("Precio"))
                Costo = IIf(Dt.Rows(0).IsNull("Costo"), Nothing, Dt.Rows(0).Item("Costo"))
                Importe = IIf(Dt.Rows(0).IsNull("Importe"), Nothing, Dt.Rows(0).Item("Importe"))
                IVA = IIf(Dt.Rows(0).IsNull("IVA"), Nothing, Dt.Rows(0).Item("IVA"))
                IEPS = IIf(Dt.Rows(0).IsNull("IEPS"), Nothing, Dt.Rows(0).Item("IEPS"))
                Observacion = IIf(Dt.Rows(0).IsNull("Observacion"), Nothing, Dt.Rows(0).Item("Observacion"))
                Nota1 = IIf(Dt.Rows(0).IsNull("Nota1"), Nothing, Dt.Rows(0).Item("Nota1"))
                Nota2 = IIf(Dt.Rows(0).IsNull("Nota2"), Nothing, Dt.Rows(0).Item("Nota2"))
                FechaFabricacion = IIf(Dt.Rows(0).IsNull("FechaFabricacion"), Nothing, Dt.Rows(0).Item("FechaFabricacion"))
                IDEstadoCalidad = IIf(Dt.Rows(0).IsNull("IDEstadoCalidad"), Nothing, Dt.Rows(0).Item("IDEstadoCalidad"))
                CajaXConjunto = IIf(Dt.Rows(0).IsNull("CajaXConjunto"), Nothing, Dt.Rows(0).Item("CajaXConjunto"))
                UnidadXCaja = IIf(Dt.Rows(0).IsNull("UnidadXCaja"), Nothing, Dt.Rows(0).Item("UnidadXCaja"))
            Else
                ' A missing row is reported through _Err and _ErrorStr rather than an exception,
                ' so callers have to check them after SeleccionaProceso.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & IDDocumentoIngreso & " y IDDetalleIngreso " & IDDetalleIngreso.ToString
            End If
        End If

        ' The DataSet and table are disposed whether or not the load succeeded. Dt is still
        ' Nothing when the query failed, which this check allows for.
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If

    End Sub

    
    ''' <summary>
    ''' General filtered listing of a document's lines. IDDetalleIngreso, IDEstadoIngreso,
    ''' IDProducto and FacturaOriginal are each added as an AND condition only when set, so setting
    ''' none returns the whole document. It includes Pesar from the left-joined CriterioSurtido.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Db
        Dim Ds As DataSet
        Dim Cmd As String
        Dim cadOuter
        Db = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        Cmd = "SELECT  DI.IDDocumentoIngreso, DI.IDDetalleIngreso, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDProducto, P.Nombre AS NombreProducto, DI.IDEstadoIngreso, "
        Cmd += " EI.Nombre AS NombreEstadoIngreso, DI.DocumentoAlternativo, DI.LoteFabricante, DI.LoteProveedor, DI.FacturaOriginal, DI.NumeroPartidaOriginal, DI.FechaFactura, "
        Cmd += " DI.FechaCaducidad, DI.CantidadImportada, DI.CantidadPedida, DI.CantidadRecibida, DI.CantidadAduana, DI.Precio, DI.Costo, DI.Importe, DI.IVA, DI.IEPS, "
        Cmd += " DI.Observacion, DI.Nota1, DI.Nota2, CS.Pesar, DI.CajaXConjunto, DI.UnidadXCaja"
        Cmd += " FROM DetalleIngreso AS DI INNER JOIN"
        Cmd += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        Cmd += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto INNER JOIN"
        Cmd += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso LEFT OUTER JOIN"
        Cmd += " CriterioSurtido AS CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto"

        ' The document key is the only required filter.
        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"

        If IDDetalleIngreso <> Nothing Then
            Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        End If
        If IDEstadoIngreso <> Nothing Then
            Cmd = Cmd & " AND DI.IDEstadoIngreso = " & IDEstadoIngreso.ToString
        End If
        If IDProducto <> Nothing Then
            Cmd = Cmd & " AND DI.IDProducto = '" & _Texto(IDProducto) & "'"
        End If
        If FacturaOriginal <> Nothing Then
            Cmd = Cmd & " AND DI.FacturaOriginal = '" & _Texto(FacturaOriginal) & "'"
        End If

        'Si el campo ordena es nothing entonces se asigna un ordenamiento por default
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Cmd = Cmd & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso"
        Else
            Cmd = Cmd & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso")
        End If
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Returns the highest IDDetalleIngreso used in the document. The helper returns text, and Val
    ''' turns it into a number, yielding 0 when the text has no leading digits.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim Db
        Dim Valor As Long
        Dim Result As String
        Dim Cmd As String

        Db = TipoDB("strConnSQL")

        ' Scoped to one document, so line numbers are independent across documents.
        Cmd = "Select Max(IDDetalleIngreso) From DetalleIngreso"
        Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"

        If _EsTransaccion Then
            Result = Db.CampoDB(Cmd, Comando)
        Else
            Result = Db.CampoDB(Cmd)
        End If

        ' Conversion happens before the error is copied, so a failed query also returns the Val of
        ' whatever text came back.
        Valor = Val(Result)
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return Valor
    End Function

    ''' <summary>
    ''' Maps combo index 0 to the search column name. Any other index leaves the function's result
    ''' as Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case 0
                _ComboSeleccion = "IDDocumentoIngreso"
        End Select
    End Function

    ''' <summary>
    ''' Builds a COUNT statement for the chosen OpcionCuenta, always returning a single column named
    ''' nRegistros that _CuentaPorCondicion reads. Most cases count DetalleIngreso rows for the
    ''' document, optionally narrowed by line, state or invoice. The lot case counts distinct
    ''' products in Conjunto, and the label case counts Preingreso rows for one line.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim Cmd As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                Cmd = "SELECT Count(*) AS nRegistros"
                Cmd += " FROM DetalleIngreso"
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
            Case OpcionCuenta.CuentaPorDocumento
                Cmd = "SELECT Count(*) AS nRegistros"
                Cmd += " FROM DetalleIngreso"
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
            Case OpcionCuenta.CuentaPorDocumentoEstado
                Cmd = "SELECT Count(*) AS nRegistros"
                Cmd += " FROM DetalleIngreso"
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDEstadoIngreso = " & IDEstadoIngreso.ToString
            Case OpcionCuenta.CuentaPorDocumentoFactura
                Cmd = "SELECT Count(*) AS nRegistros"
                Cmd += " FROM DetalleIngreso"
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND FacturaOriginal = '" & _Texto(FacturaOriginal) & "'"
            ' Counts distinct IDProducto values in Conjunto rows with this LoteProveedor where
            ' IDConjunto equals IDContenedor. IDEstadoCalidad narrows the count only when it is
            ' set.
            Case OpcionCuenta.CuentaProductosPorLoteProveedor
                Cmd = "SELECT Count(DISTINCT (IDProducto)) AS nRegistros "
                Cmd += "  FROM Conjunto"
                Cmd = Cmd & "  WHERE LoteProveedor='" & _Texto(LoteProveedor) & "' and IDConjunto=IDContenedor "
                If IDEstadoCalidad <> Nothing Then
                    Cmd = Cmd & " AND IDEstadoCalidad='" & _Texto(IDEstadoCalidad) & "'"
                End If
            Case OpcionCuenta.CuentaEtiquetasPreingreso
                Cmd = "SELECT Count(*) AS nRegistros"
                Cmd += " FROM Preingreso"
                Cmd = Cmd & " WHERE IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

        End Select
        Return Cmd
    End Function

    ''' <summary>
    ''' Runs the count and returns nRegistros as a Double, or 0 when no row comes back or the value
    ''' is NULL. On a helper error, _Err and _ErrorStr are copied. On success they are left as they
    ''' were, unlike most methods here, which overwrite them every time.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Dim Db
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim Cmd As String
        Dim nRegistros As Integer = 0
        Dim cadOuter As String

        Db = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        Cmd += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "DetalleIngreso")
        End If
        ' Reading Ds.Tables only when the helper reports no error keeps a failed query from
        ' reaching the row access.
        If Not Db.err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                ' For a NULL count, IIf picks Nothing, which assigns 0 to the Integer.
                nRegistros = IIf(Dt.Rows(0).IsNull("nRegistros"), Nothing, Dt.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = Db.Err
            _ErrorStr = Db.ErrorStr
        End If

        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
        Return nRegistros
    End Function

    ''' <summary>
    ''' In one batch, adds Cantidad to CantidadRecibida of the breakdown row that matches document,
    ''' line, company, FacturaOriginal and IDRecepcionTransporte. If no such row exists, it inserts
    ''' a new one with that quantity. Example: an existing row holding 10 with Cantidad 5 ends at
    ''' 15; without a row, a new one is created holding 5.
    ''' </summary>
    Private Sub _AgregaDesglose(ByVal IdRecepcion As String)

        Dim Db
        Dim Cmd As String
        Db = TipoDB("strConnSQL")

        ' The IF EXISTS test, the UPDATE and the INSERT run on the server as one batch, so no
        ' separate read is needed on this side.
        Cmd = "If EXISTS (SELECT DE.CantidadRecibida from DesgloseIngresoFactura DE WHERE "
        Cmd = Cmd & " DE.IDDocumentoingreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND DE.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        Cmd = Cmd & " AND DE.IDCompania =  " & IDCompania.ToString
        Cmd = Cmd & " AND DE.FacturaOriginal = '" & _Texto(FacturaOriginal) & "' AND IDRecepcionTransporte= '" & _Texto(IDRecepcionTransporte) & "')"
        ' Cantidad is written bare with ToString, so it must render as a number.
        Cmd = Cmd & " UPDATE DesgloseIngresoFactura set CantidadRecibida = CantidadRecibida + " & Cantidad.ToString
        Cmd = Cmd & " WHERE IDDocumentoingreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        Cmd = Cmd & " AND IDCompania = " & IDCompania.ToString
        Cmd = Cmd & " AND FacturaOriginal = '" & _Texto(FacturaOriginal) & "' AND IDRecepcionTransporte= '" & _Texto(IDRecepcionTransporte) & "'"
        ' The INSERT takes its reception key from the IdRecepcion argument, not from the property
        ' used in the test above.
        Cmd = Cmd & " Else "
        Cmd = Cmd & "INSERT into DesgloseIngresoFactura (IDDocumentoIngreso,IDDetalleIngreso,IDCompania,FacturaOriginal,"
        Cmd = Cmd & "IDRecepciontransporte,CantidadRecibida) Values("
        Cmd = Cmd & "'" & _Texto(IDDocumentoIngreso) & "',"
        Cmd = Cmd & IDDetalleIngreso.ToString & ","
        Cmd = Cmd & IDCompania.ToString & ","
        Cmd = Cmd & "'" & _Texto(FacturaOriginal) & "',"
        Cmd = Cmd & "'" & _Texto(IdRecepcion) & "',"
        Cmd = Cmd & Cantidad.ToString & ")"

        If _EsTransaccion Then
            Db.EjecutaDB(Cmd, Comando)
        Else
            Db.EjecutaDB(Cmd)
        End If
        _Err = Db.err
        _ErrorStr = Db.errorstr
    End Sub

    ''' <summary>
    ''' Reads breakdown rows for IDRecepcionTransporte, joined to DocumentoIngreso for
    ''' IDTipoIngreso. With opcion 1 it returns DISTINCT reception, document, company and invoice
    ''' combinations across the whole reception. Any other value returns per-line rows with
    ''' quantities, narrowed to IDDocumentoIngreso and to the IDDetalleIngreso property.
    ''' </summary>
    Private Function _SeleccionaDesglose(ByVal opcion As Integer, ByVal IdDetalle As Integer) As DataSet

        Dim Db
        Dim Ds As DataSet
        Dim Cmd As String
        Db = TipoDB("strConnSQL")

        Cmd = "SELECT "
        If opcion = 1 Then
            ' The join also matches on IDCompania, so breakdown rows whose company differs from
            ' the document's are left out.
            Cmd += " Distinct DE.IDRecepcionTransporte,DE.IDDocumentoIngreso,DE.IDCompania,DE.FacturaOriginal,D.IDTipoIngreso "
            Cmd = Cmd & " FROM DesgloseIngresoFactura DE inner join DocumentoIngreso D on D.IDDocumentoIngreso = DE.IDDocumentoIngreso "
            Cmd = Cmd & " AND D.IDCompania = DE.IDCompania WHERE "
        Else
            Cmd = Cmd & " DE.IDRecepcionTransporte,DE.IDDocumentoIngreso,DE.IDDetalleIngreso,DE.IDCompania,DE.FacturaOriginal,DE.CantidadRecibida,DE.CantidadAduana,D.IDTipoIngreso " & _
            "FROM DesgloseIngresoFactura DE inner join DocumentoIngreso D on D.IDDocumentoIngreso = DE.IDDocumentoIngreso AND D.IDCompania = DE.IDCompania WHERE "
        End If
        Cmd = Cmd & " DE.IDRecepcionTransporte ='" & _Texto(IDRecepcionTransporte) & "'"
        If opcion = 1 Then
            Cmd = Cmd & " "
        Else
            Cmd = Cmd & " AND DE.IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "' AND DE.IDDetalleIngreso= " & IDDetalleIngreso.ToString
        End If
        ' Both shapes are ordered by document and invoice, and the returned table is named
        ' Desglose.
        Cmd = Cmd & " ORDER BY DE.IDDocumentoIngreso,DE.FacturaOriginal "


        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Cmd, "Desglose", Comando)
        Else
            Ds = Db.SeleccionaDB(Cmd, "Desglose")
        End If
        _Err = Db.err
        _ErrorStr = Db.errorstr
        Return Ds
    End Function

    ''' <summary>
    ''' Sums the received and customs quantities in histdesgloseingresofactura for the current line.
    ''' An aggregate without GROUP BY returns one row, whose sums are NULL when there are no history
    ''' rows.
    ''' </summary>
    Private Function _SeleccionaDesgloseHist() As DataSet
        Dim db
        Dim Cmd As String
        Dim Ds As DataSet

        db = TipoDB("strConnSQL")
        ' Scoped by document and line only, so history from every reception counts toward the
        ' sums.
        Cmd = "SELECT sum(cantidadRecibida) as cantidadRecibida , sum(CantidadAduana) as CantidadAduana from histdesgloseingresofactura where iddocumentoingreso ='" & _Texto(IDDocumentoIngreso) & "' AND IdDetalleIngreso = " & IDDetalleIngreso.ToString
        If _EsTransaccion Then
            Ds = db.SeleccionaDB(Cmd, "DesgloseHist", Comando)
        Else
            Ds = db.SeleccionaDB(Cmd, "DesgloseHist")
        End If
        _Err = db.err
        _ErrorStr = db.errorstr
        Return Ds
    End Function

    ''' <summary>
    ''' Spreads CantidadAduana over the line's breakdown rows for IDRecepcionTransporte. It first
    ''' subtracts the customs quantity already recorded in history. It then walks the rows in the
    ''' order returned, setting each row's CantidadAduana to the lesser of the remaining amount and
    ''' that row's CantidadRecibida, until nothing remains. Example: CantidadAduana 50 with 10 in
    ''' history leaves 40, and rows that received 25 and 30 get 25 and 15.
    ''' </summary>
    Private Sub _ModificaDesglose()

        Dim Db
        Dim Cmd As String
        Dim Ds As DataSet
        Dim Dt As DataTable
        Db = TipoDB("strConnSQL")

        Ds = _SeleccionaDesgloseHist()
        ' If the history read fails, the subtraction is skipped and the full CantidadAduana is
        ' distributed.
        If _Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                ' An unset quantity is treated as 0 before the subtraction.
                If CantidadAduana = Nothing Then CantidadAduana = 0
                ' A NULL history sum is read as 0, so a line with no history keeps its full
                ' amount.
                CantidadAduana = CantidadAduana - CDbl(IIf(Dt.Rows(0).IsNull("CantidadAduana"), 0, Dt.Rows(0).Item("CantidadAduana")))
            End If
            Dt = Nothing
        End If
        Ds = Nothing
        ' Option 0 requests the per-line rows for the current key.
        Ds = _SeleccionaDesglose(0, 1)
        If _Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                For Each Dr As DataRow In Dt.Rows
                    ' The loop stops once the remaining amount is used up or negative, so later
                    ' rows keep their stored CantidadAduana.
                    If Not CantidadAduana > 0 Then Exit For
                    Cmd = "Update DesgloseIngresoFactura Set "
                    ' When the remainder is more than the row received, the row is capped at its
                    ' CantidadRecibida and the excess carries on. Otherwise the whole remainder
                    ' goes to this row and drops to 0.
                    If CantidadAduana > CDbl(Dr("CantidadRecibida")) Then
                        Cmd = Cmd & "CantidadAduana = " & CDbl(Dr("CantidadRecibida")).ToString
                        ' This changes the CantidadAduana property itself, so after the call it
                        ' holds whatever was left over, or 0 when fully distributed.
                        CantidadAduana = CantidadAduana - CDbl(Dr("CantidadRecibida"))
                    ElseIf CantidadAduana > 0 Then
                        Cmd = Cmd & "CantidadAduana = " & CantidadAduana.ToString
                        CantidadAduana = 0
                    End If
                    ' Each update targets one breakdown row by document, line, that row's invoice
                    ' and that row's reception.
                    Cmd = Cmd & " Where IdDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
                    Cmd = Cmd & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                    Cmd = Cmd & " AND FacturaOriginal = '" & _Texto(Dr("FacturaOriginal")) & "'"
                    Cmd = Cmd & " AND IDRecepcionTransporte = '" & _Texto(Dr("IDRecepcionTransporte")) & "'"

                    If _EsTransaccion Then
                        Db.EjecutaDB(Cmd, Comando)
                    Else
                        Db.EjecutaDB(Cmd)
                    End If
                Next
            End If
            ' Err is checked once after the loop, reading the helper's state at that point.
            If Db.Err Then
                _Err = Db.Err
                _ErrorStr = Db.ErrorStr
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        End If

        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Updates every breakdown row of the document and reception whose invoice equals _Factura and
    ''' whose CantidadAduana is not NULL. It sets the amounts, puts _RelojChecador into Nota1, takes
    ''' DocumentoAlternativo from the property and changes the invoice to _FacturaOriginal. Returns
    ''' False and records the error on failure; otherwise returns True without touching _Err.
    ''' </summary>
    Private Function _ActualizaDesglose(ByVal _FacturaOriginal As String, ByVal _Importe As Double, ByVal _IVA As Double, ByVal _IEPS As Double, ByVal _RelojChecador As String, ByVal _Factura As String) As Boolean

        Dim Db
        Dim Cmd As String
        Db = TipoDB("strConnSQL")


        Cmd = "Update DesgloseIngresoFactura Set Importe= " & _Importe.ToString & ","
        Cmd = Cmd & " IVA= " & _IVA.ToString & ",IEPS =" & _IEPS.ToString & ",Nota1='" & _Texto(_RelojChecador) & "',"
        Cmd = Cmd & " DocumentoAlternativo ='" & _Texto(DocumentoAlternativo) & "',"
        Cmd = Cmd & " FacturaOriginal ='" & _Texto(_FacturaOriginal) & "'"
        Cmd = Cmd & " where IDDocumentoIngreso = '" & _Texto(IDDocumentoIngreso) & "'"
        Cmd = Cmd & " AND IDRecepcionTransporte ='" & _Texto(IDRecepcionTransporte) & "'"
        ' Rows are matched on the old invoice value _Factura while FacturaOriginal is set to the
        ' new one. Passing the same value for both only refreshes the amounts.
        Cmd = Cmd & " AND FacturaOriginal = '" & _Texto(_Factura) & "'"
        Cmd = Cmd & " AND CantidadAduana is not null "

        If _EsTransaccion Then
            Db.EjecutaDB(Cmd, Comando)
        Else
            Db.EjecutaDB(Cmd)
        End If
        ' Success depends on the helper's Err alone, so an update that matched no rows still
        ' returns True.
        If Db.Err Then
            _Err = Db.Err
            _ErrorStr = Db.ErrorStr
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' The public members below only forward to the private methods. After each call, the outcome
    ''' is in _Err and _ErrorStr.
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
    ''' The argument becomes the reception key of an inserted row, while the existence check uses
    ''' the IDRecepcionTransporte property.
    ''' </summary>
    Public Sub AgregaDesglose(ByVal IdRecepcionTransporte As String)
        _AgregaDesglose(IdRecepcionTransporte)
    End Sub

    ''' <summary>
    ''' Overload that runs a single-field UPDATE; the parameterless Modifica rewrites the whole
    ''' line.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub
    ''' <summary>
    ''' Returns all lines of the current document, sorted by CampoOrdena when it is valid.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Passes the enum on to the Integer overload of _Selecciona.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    ''' <summary>
    ''' Returns the raw row for the current key without copying it into the properties.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    ''' <summary>
    ''' Uses CampoBusca and ValorBusca along with the document key.
    ''' </summary>
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Fills the properties from the row at the current key. Check the error state afterwards,
    ''' since a missing row does not raise an exception.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Applies only the optional filters that are set on the object.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Highest line number in the current document, or 0 when the result has no number.
    ''' </summary>
    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' Fills the given list control through the inherited _ComboBusqueda, with IDDocumentoIngreso
    ''' as the only search field.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDDocumentoIngreso", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' Returns 0 both for an empty count and for a failed query, so check _Err to tell them apart.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' opcion 1 gives the reception summary; any other value gives per-line rows for the current
    ''' key.
    ''' </summary>
    Public Function SeleccionaDesglose(ByVal opcion As Integer, ByVal IdDetalleIngreso As Integer) As DataSet
        Return _SeleccionaDesglose(opcion, IdDetalleIngreso)
    End Function

    ''' <summary>
    ''' Changes CantidadAduana on this object as it distributes it.
    ''' </summary>
    Public Sub ModificaDesglose()
        _ModificaDesglose()
    End Sub
    ''' <summary>
    ''' _Factura selects the rows and _FacturaOriginal is the invoice value written to them.
    ''' </summary>
    Public Function ActualizaDesglose(ByVal _FacturaOriginal As String, ByVal _Importe As Double, ByVal _IVA As Double, ByVal _IEPS As Double, ByVal _RelojChecador As String, ByVal _Factura As String) As Boolean
        Return _ActualizaDesglose(_FacturaOriginal, _Importe, _IVA, _IEPS, _RelojChecador, _Factura)
    End Function
    ''' <summary>
    ''' Declared without a return type, so callers receive the DataSet typed as Object.
    ''' </summary>
    Public Function SeleccionaBuscaDesglose()
        Return _SeleccionaBuscaDesglose()
    End Function


    ''' <summary>
    ''' _Selecciona receives these as Integer values and _CreaCondicion compares them against these
    ''' members, so each member must keep its case there.
    ''' </summary>
    Public Enum OpcionConsulta As Integer
        SeleccionaPendientes
        SeleccionaEstadoIngreso
        SeleccionaPorProductoFecha
        SeleccionaPorProducto
        SeleccionaPendientesRF
        SeleccionaDistribucionIngreso
        SeleccionaEstadoIngresoDI
        SeleccionaPorDocumentoRecibido
        SeleccionaPorRecepcionRecibido
        SeleccionaDatosXFacturaOriginal
        SeleccionaPorDocumentoDesglose
    End Enum
    ''' <summary>
    ''' Each member selects a COUNT statement in _CreaCuentaCondicion, and every one produces a
    ''' single nRegistros column.
    ''' </summary>
    Public Enum OpcionCuenta As Integer
        CuentaPorLlave
        CuentaPorDocumento
        CuentaPorDocumentoEstado
        CuentaPorDocumentoFactura
        CuentaProductosPorLoteProveedor
        CuentaEtiquetasPreingreso
    End Enum
    Private Enum TipoBusqueda As Integer
        IDDocumentoIngreso
    End Enum
    ''' <summary>
    ''' The four General members overwrite a quantity, the next five add to the stored quantity, and
    ''' the last three set state or invoice fields, as built in _CreaCadenaModificacion.
    ''' </summary>
    Public Enum TipoModificacion
        GeneralImportada
        GeneralPedida
        GeneralRecibida
        GeneralAduana
        Importada
        Pedida
        Recibida
        Aduana
        RecibidaAduana
        EstadoIngreso
        FacturaOriginal
        DatosFacturaOriginal
    End Enum

End Class
