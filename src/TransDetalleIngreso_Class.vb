' Records, reads and deletes timestamped transaction rows for receipt-document detail lines in the
' TransDetalleIngreso table, building each SQL statement as text and running it through the
' connection object returned by General_Module.TipoDB("strConnSQL"). The detail's own data comes
' from the inherited properties, either filled by CopiaDetalle from a DetalleIngreso_Class or
' loaded from the database by SeleccionaProceso, while FechaHora, IDUsuario and IDTipoTransaccion
' are set on this class. Together with IDDocumentoIngreso and IDDetalleIngreso, those three values
' are what Elimina and SeleccionaLlave match on. Setting Comando before any call makes every
' statement run on that command, so the work can share one outer transaction. Every data method
' copies Err and ErrorStr from the connection into the inherited _Err and _ErrorStr, so callers
' check those after each call.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports LORSANIX.General_Module
Imports LORSANIX.General_Class
Imports LORSANIX.DetalleIngresoGenerica_Class

Public Class TransDetalleIngreso_Class
Inherits DetalleIngresoGenerica_Class


    ''' <summary>
    ''' Command object that is handed to EjecutaDB and SeleccionaDB as their extra argument; it is
    ''' only used when _EsTransaccion is True.
    ''' </summary>
    Dim _Comando As Object 
    ''' <summary>
    ''' Only the Comando setter sets this flag, and nothing in the class clears it, so once a
    ''' command is assigned, every later statement from this instance runs on it.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False	
    Dim _FechaHora As Date
    Dim _IDUsuario As String
    Dim _IDTipoTransaccion As Integer
    Dim _NombreCompania As String
    Dim _NombreProducto As String
    Dim _NombreEstadoIngreso As String

    ''' <summary>
    ''' Attempt counter for _Agrega. Agrega sets it to 1, and each failed attempt adds one until it
    ''' reaches 60.
    ''' </summary>
    Dim _Intento As Integer
    Dim _FechaHoraInicial As Date
    Dim _FechaHoraFinal As Date

    ''' <summary>
    ''' The ordinals 0 and 1 match the field names that _ComboSeleccion returns and the order of the
    ''' list passed by ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDDocumentoIngreso = 0    
        IDDetalleIngreso = 1
    End Enum

    Public Enum TipoConsulta As Integer
        DoctosRecibidoConFecha = 0   
        DoctosRecibidoConFechaConsol = 1
    End Enum


    ''' <summary>
    ''' Assigning any value, Nothing included, switches the instance to transactional mode through
    ''' _EsTransaccion.
    ''' </summary>
    Property Comando() As Object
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

    Public Property IDUsuario() As String
    Get
        IDUsuario = _IDUsuario
    End Get
    Set(ByVal Value As String)
        _IDUsuario = Value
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


    Public Property FechaHoraInicial() As Date
    Get
        FechaHoraInicial = _FechaHoraInicial
    End Get
    Set(ByVal Value As Date)
        _FechaHoraInicial = Value
    End Set
    End Property

    Public Property FechaHoraFinal() As Date
    Get
        FechaHoraFinal = _FechaHoraFinal
    End Get
    Set(ByVal Value As Date)
        _FechaHoraFinal = Value
    End Set
    End Property


    ''' <summary>
    ''' Builds the INSERT text from the current property values. Strings are quoted with single
    ''' quotes doubled, and dates go through General_Module.FormateaFecha or FormateaFechaHora.
    ''' </summary>
    Private Function _CadenaAgrega() As String

      Dim strSQL As String

      ' In VB, comparing with Nothing means comparing with the type's default value. Empty
      ' strings, zero numbers and DateTime.MinValue dates are therefore written as NULL. For
      ' example, a Precio of 0 is stored as NULL, not as 0. CantidadRecibida and CantidadAduana
      ' differ: a zero there is written as 0. CantidadPedida and the key columns are always
      ' written as literal values.
      strSQL = "INSERT INTO TransDetalleIngreso (IDDocumentoIngreso,IDDetalleIngreso,FechaHora,IDUsuario," & _
             " IDTipoTransaccion,IDCompania,IDProducto,IDEstadoIngreso,DocumentoAlternativo,LoteFabricante,LoteProveedor," & _
             " FacturaOriginal,NumeroPartidaOriginal,FechaFactura,FechaCaducidad,CantidadImportada,CantidadPedida," & _
             " CantidadRecibida,CantidadAduana,Precio,Costo,Importe,IVA,IEPS,Observacion,Nota1,Nota2)" & _
             " VALUES (" & _
               "'" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'," & _
               Me.IDDetalleIngreso.ToString & "," & _
               General_Module.FormateaFechaHora(Me.FechaHora) & ",'" & _
               Replace(Me.IDUsuario, "'", "''") & "'," & _
               Me.IDTipoTransaccion.ToString & "," & _
               Me.IDCompania.ToString & ",'" & _
               Replace(Me.IDProducto, "'", "''") & "'," & _
               Me.IDEstadoIngreso.ToString & "," & _
               IIf(Me.DocumentoAlternativo = Nothing, "NULL", "'" & Replace(Me.DocumentoAlternativo, "'", "''") & "'") & "," & _
               IIf(Me.LoteFabricante = Nothing, "NULL", "'" & Replace(Me.LoteFabricante, "'", "''") & "'") & "," & _
               IIf(Me.LoteProveedor = Nothing, "NULL", "'" & Replace(Me.LoteProveedor, "'", "''") & "'") & "," & _
               IIf(Me.FacturaOriginal = Nothing, "NULL", "'" & Replace(Me.FacturaOriginal, "'", "''") & "'") & "," & _
               IIf(Me.NumeroPartidaOriginal = Nothing, "NULL", Me.NumeroPartidaOriginal.ToString) & "," & _
               IIf(Me.FechaFactura = Nothing, "NULL", General_Module.FormateaFecha(Me.FechaFactura)) & "," & _
               IIf(Me.FechaCaducidad = Nothing, "NULL", General_Module.FormateaFecha(Me.FechaCaducidad)) & "," & _
               IIf(Me.CantidadImportada = Nothing, "NULL", Me.CantidadImportada.ToString) & "," & _
                 Me.CantidadPedida.ToString & "," & _
                 IIf(Me.CantidadRecibida = Nothing, "0", Me.CantidadRecibida.ToString) & "," & _
               IIf(Me.CantidadAduana = Nothing, "0", Me.CantidadAduana.ToString) & "," & _
               IIf(Me.Precio = Nothing, "NULL", Me.Precio.ToString) & "," & _
               IIf(Me.Costo = Nothing, "NULL", Me.Costo.ToString) & "," & _
               IIf(Me.Importe = Nothing, "NULL", Me.Importe.ToString) & "," & _
               IIf(Me.IVA = Nothing, "NULL", Me.IVA.ToString) & "," & _
               IIf(Me.IEPS = Nothing, "NULL", Me.IEPS.ToString) & "," & _
               IIf(Me.Observacion = Nothing, "NULL", "'" & Replace(Me.Observacion, "'", "''") & "'") & "," & _
               IIf(Me.Nota1 = Nothing, "NULL", "'" & Replace(Me.Nota1, "'", "''") & "'") & "," & _
               IIf(Me.Nota2 = Nothing, "NULL", "'" & Replace(Me.Nota2, "'", "''") & "'") & ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Inserts the row, retrying by recursion. Each retry stamps FechaHora with Now(), so a retried
    ''' insert carries a new timestamp. When the insert finally succeeds, that final FechaHora stays
    ''' on the instance, which matters for later Elimina or SeleccionaLlave calls.
    ''' </summary>
    Private Sub _Agrega()

        Dim Conexion As Object
        Dim strSQL As String

        Try

            ' With Agrega starting the count at 1, the statement runs at most 59 times, at counts
            ' 1 through 59. The call that sees 60 only records the failure.
            If _Intento < 60 Then

                Conexion = General_Module.TipoDB("strConnSQL")

                strSQL = Me._CadenaAgrega

                If _EsTransaccion Then
                    Conexion.EjecutaDB(strSQL,Me.Comando)
                Else
                    Conexion.EjecutaDB(strSQL)
                End If

                Me._Err = Conexion.Err
                Me._ErrorStr = Conexion.ErrorStr

                ' A database error reported through Conexion.Err, with no exception thrown, also
                ' leads to a retry. Each retry adds one level of recursion.
                If _Err Then
                    _Intento += 1
                    Me.FechaHora = Now()
                    _Agrega()
                End If
            Else
                ' The last error message captured before the limit is kept and prefixed, so the
                ' caller sees both the give-up notice and the last cause.
                Me._Err = True
                Me._ErrorStr = "No se logro agregar la transaccion.  " & Me._ErrorStr
            End If

        Catch ex As Exception
            ' When an exception is thrown, its message replaces _ErrorStr and the same retry path
            ' runs. Exceptions and connection errors count against the one shared 60-attempt
            ' limit.
            Me._Err = True
            Me._ErrorStr = ex.Message
            _Intento += 1
            Me.FechaHora = Now()
            _Agrega()
        End Try

    End Sub

    ''' <summary>
    ''' Deletes one transaction row, matched on all five identifying values. FechaHora must equal
    ''' the stored value exactly as FormateaFechaHora renders it, so it is normally taken from a
    ''' prior Agrega or SeleccionaProceso on this instance.
    ''' </summary>
    Private Sub _Elimina()

      Dim Conexion As Object
      Dim strSQL As String

      Conexion = General_Module.TipoDB("strConnSQL")

      strSQL = "DELETE FROM TransDetalleIngreso"

      strSQL = strSQL & " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"

      strSQL = strSQL & " AND   IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
      strSQL = strSQL & " AND FechaHora = " & General_Module.FormateaFechaHora(Me.FechaHora)
      strSQL = strSQL & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
      strSQL = strSQL & " AND IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString

      If _EsTransaccion Then
        Conexion.EjecutaDB(strSQL, Me.Comando)
      Else
        Conexion.EjecutaDB(strSQL)
      End If

      Me._Err = Conexion.Err
      Me._ErrorStr = Conexion.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes every transaction row of the detail line, whatever its timestamp, user or
    ''' transaction type.
    ''' </summary>
    Private Sub _EliminaXDetalle()

      Dim Conexion As Object
      Dim strSQL As String

      Conexion = General_Module.TipoDB("strConnSQL")

      strSQL = "DELETE FROM TransDetalleIngreso"

      strSQL = strSQL & " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
      strSQL = strSQL & " AND   IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString

      If _EsTransaccion Then
        Conexion.EjecutaDB(strSQL, Me.Comando)
      Else
        Conexion.EjecutaDB(strSQL)
      End If

      Me._Err = Conexion.Err
      Me._ErrorStr = Conexion.ErrorStr

    End Sub


    ''' <summary>
    ''' Returns every transaction row of one detail line, with the names of the user, transaction
    ''' type, company, product and receipt state joined in. Because the joins are INNER, a row whose
    ''' reference is missing from any of those tables is left out.
    ''' </summary>
    Private Function _Selecciona() As DataSet

      Dim Conexion As Object
      Dim strSQL As String
      Dim dts As DataSet

      Conexion = General_Module.TipoDB("strConnSQL")

      strSQL = "SELECT TDI.IDDocumentoIngreso, TDI.IDDetalleIngreso, TDI.FechaHora, TDI.IDUsuario, U.Nombre AS NombreUsuario, TDI.IDTipoTransaccion, " & _
               " T.Nombre AS NombreTipoTransaccion, TDI.IDCompania, C.Nombre AS NombreCompania, TDI.IDProducto, P.Nombre AS NombreProducto, TDI.IDEstadoIngreso, " & _
               " E.Nombre AS NombreEstadoIngreso, TDI.DocumentoAlternativo, TDI.LoteFabricante, TDI.LoteProveedor, TDI.FacturaOriginal, TDI.NumeroPartidaOriginal, " & _
               " TDI.FechaFactura, TDI.FechaCaducidad, TDI.CantidadImportada, TDI.CantidadPedida, TDI.CantidadRecibida, TDI.CantidadAduana, TDI.Precio, TDI.Costo, TDI.Importe, " & _
               " TDI.IVA, TDI.IEPS, TDI.Observacion, TDI.Nota1, TDI.Nota2"
      strSQL = strSQL & " FROM TransDetalleIngreso AS TDI INNER JOIN"
      strSQL = strSQL & " Usuario AS U ON TDI.IDUsuario = U.IDUsuario INNER JOIN"
      strSQL = strSQL & " TipoTransaccion AS T ON TDI.IDTipoTransaccion = T.IDTipoTransaccion INNER JOIN"
      strSQL = strSQL & " Compania AS C ON TDI.IDCompania = C.IDCompania INNER JOIN"
      ' Products are matched on both company and product code, so the same IDProducto under
      ' another company does not match.
      strSQL = strSQL & " Producto AS P ON TDI.IDCompania = P.IDCompania AND TDI.IDProducto = P.IDProducto INNER JOIN"
      strSQL = strSQL & " EstadoIngreso AS E ON TDI.IDEstadoIngreso = E.IDEstadoIngreso"
      strSQL = strSQL & " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
      strSQL = strSQL & " AND   IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString

      ' A caller-supplied sort is used only if _OrdenValido accepts it. Otherwise the rows come in
      ' document, detail and time order.
      If Not _OrdenValido() Then
        strSQL = strSQL & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, FechaHora"
      Else
        strSQL = strSQL & " ORDER BY " & CStr(Me.CampoOrdena) & " " & CStr(Me.TipoOrdena)
      End If

      If _EsTransaccion Then
       dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso",Me.Comando)
      Else
       dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso")
      End If

      Me._Err = Conexion.Err
      Me._ErrorStr = Conexion.ErrorStr

      Return dts

    End Function 


    Private Function _CreaCadenaRecibidoConFecha()

        Dim strSql As String 

        Return strSql

    End Function

    Private Function _CreaCadenaRecibidoConFechaConsol()

        Dim strSql As String

        Return strSql

    End Function

    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String

        Dim strSQL As String

        Select Case OpcionConsulta

            Case TipoConsulta.DoctosRecibidoConFecha
                strSQL = _CreaCadenaRecibidoConFecha()

            Case TipoConsulta.DoctosRecibidoConFechaConsol
                strSQL = _CreaCadenaRecibidoConFechaConsol()

        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Runs the statement chosen by _CreaCadenaConsulta for the given option, through the same
    ''' transactional or plain path and with the same error copying as the other selects.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        Dim Conexion As Object
        Dim strSQL As String
        Dim dts As DataSet

        Conexion = General_Module.TipoDB("strConnSQL")

        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            dts = Conexion.SeleccionaDB(strSQL, "TransDetalleIngreso", Me.Comando)
        Else
            dts = Conexion.SeleccionaDB(strSQL, "TransDetalleIngreso")
        End If

        Me._Err = Conexion.Err
        Me._ErrorStr = Conexion.ErrorStr

        Return dts

    End Function

    ''' <summary>
    ''' Selects the single transaction row identified by document, detail, FechaHora, user and
    ''' transaction type, with the same joined names as _Selecciona. SeleccionaProceso builds on
    ''' this query.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

      Dim Conexion As Object
      Dim strSQL As String
      Dim dts As DataSet

      Conexion = General_Module.TipoDB("strConnSQL")

      strSQL = "SELECT TDI.IDDocumentoIngreso, TDI.IDDetalleIngreso, TDI.FechaHora, TDI.IDUsuario, U.Nombre AS NombreUsuario, TDI.IDTipoTransaccion, " & _
               " T.Nombre AS NombreTipoTransaccion, TDI.IDCompania, C.Nombre AS NombreCompania, TDI.IDProducto, P.Nombre AS NombreProducto, TDI.IDEstadoIngreso, " & _
               " E.Nombre AS NombreEstadoIngreso, TDI.DocumentoAlternativo, TDI.LoteFabricante, TDI.LoteProveedor, TDI.FacturaOriginal, TDI.NumeroPartidaOriginal, " & _
               " TDI.FechaFactura, TDI.FechaCaducidad, TDI.CantidadImportada, TDI.CantidadPedida, TDI.CantidadRecibida, TDI.CantidadAduana, TDI.Precio, TDI.Costo, TDI.Importe, " & _
               " TDI.IVA, TDI.IEPS, TDI.Observacion, TDI.Nota1, TDI.Nota2"
      strSQL = strSQL & " FROM TransDetalleIngreso AS TDI INNER JOIN"
      strSQL = strSQL & " Usuario AS U ON TDI.IDUsuario = U.IDUsuario INNER JOIN"
      strSQL = strSQL & " TipoTransaccion AS T ON TDI.IDTipoTransaccion = T.IDTipoTransaccion INNER JOIN"
      strSQL = strSQL & " Compania AS C ON TDI.IDCompania = C.IDCompania INNER JOIN"
      strSQL = strSQL & " Producto AS P ON TDI.IDCompania = P.IDCompania AND TDI.IDProducto = P.IDProducto INNER JOIN"
      strSQL = strSQL & " EstadoIngreso AS E ON TDI.IDEstadoIngreso = E.IDEstadoIngreso"

      strSQL = strSQL & " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
      strSQL = strSQL & " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
      ' The timestamp is compared for equality, so it must match the stored value exactly as
      ' General_Module.FormateaFechaHora renders it.
      strSQL = strSQL & " AND FechaHora = " & General_Module.FormateaFechaHora(Me.FechaHora)
      strSQL = strSQL & " AND TDI.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
      strSQL = strSQL & " AND TDI.IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString


      If _EsTransaccion Then
        dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso",Me.Comando)
      Else
        dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso")
      End If

      Me._Err = Conexion.Err
      Me._ErrorStr = Conexion.ErrorStr

      Return dts

    End Function


    ''' <summary>
    ''' Search within one detail line. The document and detail filters are always applied, and the
    ''' CampoBusca condition is added on top of them.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim Conexion As Object
      Dim strSQL As String
      Dim dts As DataSet

      Conexion = General_Module.TipoDB("strConnSQL")

      strSQL = "SELECT TDI.IDDocumentoIngreso, TDI.IDDetalleIngreso, TDI.FechaHora, TDI.IDUsuario, U.Nombre AS NombreUsuario, TDI.IDTipoTransaccion, " & _
               " T.Nombre AS NombreTipoTransaccion, TDI.IDCompania, C.Nombre AS NombreCompania, TDI.IDProducto, P.Nombre AS NombreProducto, TDI.IDEstadoIngreso, " & _
               " E.Nombre AS NombreEstadoIngreso, TDI.DocumentoAlternativo, TDI.LoteFabricante, TDI.LoteProveedor, TDI.FacturaOriginal, TDI.NumeroPartidaOriginal, " & _
               " TDI.FechaFactura, TDI.FechaCaducidad, TDI.CantidadImportada, TDI.CantidadPedida, TDI.CantidadRecibida, TDI.CantidadAduana, TDI.Precio, TDI.Costo, TDI.Importe, " & _
               " TDI.IVA, TDI.IEPS, TDI.Observacion, TDI.Nota1, TDI.Nota2"
      strSQL = strSQL & " FROM TransDetalleIngreso AS TDI INNER JOIN"
      strSQL = strSQL & " Usuario AS U ON TDI.IDUsuario = U.IDUsuario INNER JOIN"
      strSQL = strSQL & " TipoTransaccion AS T ON TDI.IDTipoTransaccion = T.IDTipoTransaccion INNER JOIN"
      strSQL = strSQL & " Compania AS C ON TDI.IDCompania = C.IDCompania INNER JOIN"
      strSQL = strSQL & " Producto AS P ON TDI.IDCompania = P.IDCompania AND TDI.IDProducto = P.IDProducto INNER JOIN"
      strSQL = strSQL & " EstadoIngreso AS E ON TDI.IDEstadoIngreso = E.IDEstadoIngreso"
      strSQL = strSQL & " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
      strSQL = strSQL & " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
      ' Field names other than the two listed add no condition, so the query then returns all rows
      ' of the detail line. For IDDocumentoIngreso, the value is used as a prefix: "DOC1" becomes
      ' LIKE 'DOC1%'.
      Select Case Me.CampoBusca
        Case "IDDocumentoIngreso"
          strSQL = strSQL & " AND IDDocumentoIngreso LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        Case "IDDetalleIngreso"
          Dim valorDetalle As Integer
          If Integer.TryParse(CStr(Me.ValorBusca), valorDetalle) Then
            strSQL = strSQL & " AND IDDetalleIngreso = " & valorDetalle.ToString
          Else
            ' Under standard SQL null rules, a comparison with NULL is never true. A non-numeric
            ' search value such as "abc" therefore returns no rows instead of failing the query.
            strSQL = strSQL & " AND IDDetalleIngreso = NULL"
          End If
      End Select
      ' Same sort rule as _Selecciona, with the branches written in the opposite order.
      If _OrdenValido() Then
        strSQL = strSQL & " ORDER BY " & CStr(Me.CampoOrdena) & " " & CStr(Me.TipoOrdena)
      Else
        strSQL = strSQL & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, FechaHora"
      End If


      If _EsTransaccion Then
        dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso",Me.Comando)
      Else
        dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso")
      End If

      Me._Err = Conexion.Err
      Me._ErrorStr = Conexion.ErrorStr

      Return dts

    End Function


    ''' <summary>
    ''' Loads the row found by _SeleccionaLlave into the inherited properties and the private name
    ''' fields. Only the first row is read, and when no row exists, the method reports an error
    ''' instead of changing the properties.
    ''' </summary>
    Private Sub _SeleccionaProceso()

      Dim dts As DataSet
      Dim rows As DataTable
      Dim i As Integer = 0

      dts = _SeleccionaLlave()

      ' If the query failed, rows is never assigned. The Is Nothing checks below allow for that
      ' before disposing.
      If Not(_Err) Then
        rows = dts.Tables(0)

        If rows.Rows.Count > 0 Then
            Me.IDDocumentoIngreso = CType(rows.Rows(i)("IDDocumentoIngreso"),String)
            Me.FechaHora = CType(rows.Rows(i)("FechaHora"),Date)
            Me.IDTipoTransaccion = CType(rows.Rows(i)("IDTipoTransaccion"),Integer)
            Me.IDUsuario = CType(rows.Rows(i)("IDUsuario"),String)
            Me.IDDocumentoIngreso = CType(rows.Rows(0).Item("IDDocumentoIngreso"), String)
            Me.IDDetalleIngreso = CType(rows.Rows(0).Item("IDDetalleIngreso"), Integer)
            Me.IDCompania = CType(rows.Rows(0).Item("IDCompania"), Long)
            _NombreCompania = CType(rows.Rows(0).Item("NombreCompania"), String)
            Me.IDProducto = CType(rows.Rows(0).Item("IDProducto"), String)
            _NombreProducto = CType(rows.Rows(0).Item("NombreProducto"), String)
            Me.IDEstadoIngreso = CType(rows.Rows(0).Item("IDEstadoIngreso"), Integer)
            _NombreEstadoIngreso = CType(rows.Rows(0).Item("NombreEstadoIngreso"), String)
            ' Each NULL column passes Nothing through CType. Strings stay Nothing, numbers become
            ' 0 and dates become DateTime.MinValue. This is why _CadenaAgrega writes those same
            ' defaults back out as NULL.
            Me.DocumentoAlternativo = CType(IIf(rows.Rows(0).IsNull("DocumentoAlternativo"),Nothing,rows.Rows(0).Item("DocumentoAlternativo")) , String)
            Me.LoteFabricante = CType(IIf(rows.Rows(0).IsNull("LoteFabricante"),Nothing,rows.Rows(0).Item("LoteFabricante")) , String)
            Me.LoteProveedor = CType(IIf(rows.Rows(0).IsNull("LoteProveedor"),Nothing,rows.Rows(0).Item("LoteProveedor")) , String)
            Me.FacturaOriginal = CType(IIf(rows.Rows(0).IsNull("FacturaOriginal"),Nothing,rows.Rows(0).Item("FacturaOriginal")) , String)
            Me.NumeroPartidaOriginal = CType(IIf(rows.Rows(0).IsNull("NumeroPartidaOriginal"),Nothing,rows.Rows(0).Item("NumeroPartidaOriginal")) , Long)
            Me.FechaFactura = CType(IIf(rows.Rows(0).IsNull("FechaFactura"),Nothing,rows.Rows(0).Item("FechaFactura")) , Date)
            Me.FechaCaducidad = CType(IIf(rows.Rows(0).IsNull("FechaCaducidad"),Nothing,rows.Rows(0).Item("FechaCaducidad")) , Date)
            Me.CantidadImportada = CType(IIf(rows.Rows(0).IsNull("CantidadImportada"),Nothing,rows.Rows(0).Item("CantidadImportada")) , Double)
            ' CantidadPedida is read without a null check, matching _CadenaAgrega, which always
            ' writes it as a literal.
            Me.CantidadPedida = CType(rows.Rows(0).Item("CantidadPedida") , Double)
            Me.CantidadRecibida = CType(IIf(rows.Rows(0).IsNull("CantidadRecibida"),Nothing,rows.Rows(0).Item("CantidadRecibida")) , Double)
            Me.CantidadAduana = CType(IIf(rows.Rows(0).IsNull("CantidadAduana"),Nothing,rows.Rows(0).Item("CantidadAduana")) , Double)
            Me.Precio = CType(IIf(rows.Rows(0).IsNull("Precio"),Nothing,rows.Rows(0).Item("Precio")) , Double)
            Me.Costo = CType(IIf(rows.Rows(0).IsNull("Costo"),Nothing,rows.Rows(0).Item("Costo")) , Double)
            Me.Importe = CType(IIf(rows.Rows(0).IsNull("Importe"),Nothing,rows.Rows(0).Item("Importe")) , Double)
            Me.IVA = CType(IIf(rows.Rows(0).IsNull("IVA"),Nothing,rows.Rows(0).Item("IVA")) , Double)
            Me.IEPS = CType(IIf(rows.Rows(0).IsNull("IEPS"),Nothing,rows.Rows(0).Item("IEPS")) , Double)
            Me.Observacion = CType(IIf(rows.Rows(0).IsNull("Observacion"),Nothing,rows.Rows(0).Item("Observacion")) , String)
            Me.Nota1 = CType(IIf(rows.Rows(0).IsNull("Nota1"),Nothing,rows.Rows(0).Item("Nota1")) , String)
            Me.Nota2 = CType(IIf(rows.Rows(0).IsNull("Nota2"),Nothing,rows.Rows(0).Item("Nota2")) , String)
        Else
            ' An empty result is reported through the same _Err and _ErrorStr pair used for
            ' database errors, so callers cannot tell a missing row from a failed query by the
            ' flag alone.
            _Err = True
            _ErrorStr = "Falta información en la entidad TransDetalleIngreso para el IDDocumentoIngreso " & Me.IDDocumentoIngreso
        End If

      End If

      ' Dispose is called on both the DataSet and the table taken from it, once the values have
      ' been copied into the properties.
      If Not(dts Is Nothing) Then
        dts.Dispose
        dts = Nothing
      End If

      If Not(rows Is Nothing) Then
        rows.Dispose
        rows = Nothing
      End If

    End Sub

    ''' <summary>
    ''' Filtered listing in which each filter is added only when its property holds a non-default
    ''' value. With every filter empty, all transaction rows are returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

      Dim Conexion As Object
      Dim strSQL As String
      Dim dts As DataSet

      Conexion = General_Module.TipoDB("strConnSQL")

      strSQL = "SELECT  TDI.IDDocumentoIngreso, TDI.IDDetalleIngreso, TDI.FechaHora, TDI.IDUsuario, U.Nombre AS NombreUsuario, TDI.IDTipoTransaccion, " & _
               " T.Nombre AS NombreTipoTransaccion, TDI.IDCompania, C.Nombre AS NombreCompania, TDI.IDProducto, P.Nombre AS NombreProducto, TDI.IDEstadoIngreso, " & _
               " E.Nombre AS NombreEstadoIngreso, TDI.DocumentoAlternativo, TDI.LoteFabricante, TDI.LoteProveedor, TDI.FacturaOriginal, TDI.NumeroPartidaOriginal, " & _
               " TDI.FechaFactura, TDI.FechaCaducidad, TDI.CantidadImportada, TDI.CantidadPedida, TDI.CantidadRecibida, TDI.CantidadAduana, TDI.Precio, TDI.Costo, TDI.Importe, " & _
               " TDI.IVA, TDI.IEPS, TDI.Observacion, TDI.Nota1, TDI.Nota2"
      strSQL = strSQL & " FROM TransDetalleIngreso AS TDI INNER JOIN"
      strSQL = strSQL & " Usuario AS U ON TDI.IDUsuario = U.IDUsuario INNER JOIN"
      strSQL = strSQL & " TipoTransaccion AS T ON TDI.IDTipoTransaccion = T.IDTipoTransaccion INNER JOIN"
      strSQL = strSQL & " Compania AS C ON TDI.IDCompania = C.IDCompania INNER JOIN"
      strSQL = strSQL & " Producto AS P ON TDI.IDCompania = P.IDCompania AND TDI.IDProducto = P.IDProducto INNER JOIN"
      strSQL = strSQL & " EstadoIngreso AS E ON TDI.IDEstadoIngreso = E.IDEstadoIngreso"

      ' The "1 = 1" condition lets each optional filter be appended uniformly with AND.
      strSQL = strSQL & " WHERE 1 = 1"

      If Me.IDDocumentoIngreso <> Nothing Then
        strSQL = strSQL & " AND IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
      End If

      ' The integer is used as a Boolean, so any nonzero detail number adds the filter, and 0
      ' means no filter on the detail.
      If Me.IDDetalleIngreso Then
        strSQL = strSQL & " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
      End If

      If Me.IDProducto <> Nothing Then
        strSQL = strSQL & " AND TDI.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
      End If

      ' Same rule for IDEstadoIngreso: a state of 0 cannot be filtered on here, because 0 reads as
      ' False.
      If Me.IDEstadoIngreso Then
        strSQL = strSQL & " AND TDI.IDEstadoIngreso = " & Me.IDEstadoIngreso.ToString
      End If

      If Not _OrdenValido() Then
        strSQL = strSQL & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, FechaHora"
      Else
        strSQL = strSQL & " ORDER BY " & CStr(Me.CampoOrdena) & " " & CStr(Me.TipoOrdena)
      End If


      If _EsTransaccion Then
        dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso",Me.Comando)
      Else
        dts = Conexion.SeleccionaDB(strSQL,"TransDetalleIngreso")
      End If

      Me._Err = Conexion.Err
      Me._ErrorStr = Conexion.ErrorStr

      Return dts

    End Function


    ''' <summary>
    ''' Accepts a sort only if TipoOrdena is ASC or DESC and CampoOrdena is a comma-separated list
    ''' of names made of letters, digits, underscore or dot. "TDI.FechaHora, Nombre" with "desc"
    ''' passes, while "Nombre DESC" as the field fails because of the space.
    ''' </summary>
    Private Function _OrdenValido() As Boolean

        Dim campo As String = CStr(Me.CampoOrdena)
        Dim tipo As String = CStr(Me.TipoOrdena)

        If String.IsNullOrEmpty(campo) OrElse String.IsNullOrEmpty(tipo) Then Return False

        ' The check uses a trimmed, upper-cased copy, but the callers append the original
        ' CStr(Me.TipoOrdena). A value such as " desc " passes and goes into ORDER BY unchanged.
        tipo = tipo.Trim().ToUpperInvariant()
        If tipo <> "ASC" AndAlso tipo <> "DESC" Then Return False

        ' An empty part, for example one produced by a trailing comma in "Nombre,", rejects the
        ' whole sort.
        For Each parte As String In campo.Split(","c)
            Dim nombre As String = parte.Trim()
            If nombre.Length = 0 Then Return False
            For Each c As Char In nombre
                If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c) Then Return False
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' Maps a search-combo index to its field name using the TipoBusqueda numbering. Any other
    ''' index reaches the end of the function and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case 0
                Return "IDDocumentoIngreso"
            Case 1
                Return "IDDetalleIngreso"
        End Select

    End Function

    ''' <summary>
    ''' Copies the detail-line data from a DetalleIngreso_Class into this instance. FechaHora,
    ''' IDUsuario and IDTipoTransaccion are left untouched, so they must be set separately before
    ''' Agrega.
    ''' </summary>
    Private Sub _CopiaDetalle(ByVal _DetalleIngreso As DetalleIngreso_Class)

        Me.IDDocumentoIngreso = _DetalleIngreso.IDDocumentoIngreso
        Me.IDDetalleIngreso = _DetalleIngreso.IDDetalleIngreso
        Me.IDCompania = _DetalleIngreso.IDCompania
        Me.IDProducto = _DetalleIngreso.IDProducto
        Me.IDEstadoIngreso = _DetalleIngreso.IDEstadoIngreso
        Me.DocumentoAlternativo = _DetalleIngreso.DocumentoAlternativo
        Me.LoteFabricante = _DetalleIngreso.LoteFabricante
        Me.LoteProveedor = _DetalleIngreso.LoteProveedor
        Me.FacturaOriginal = _DetalleIngreso.FacturaOriginal
        Me.NumeroPartidaOriginal = _DetalleIngreso.NumeroPartidaOriginal
        Me.FechaFactura = _DetalleIngreso.FechaFactura
        Me.FechaCaducidad = _DetalleIngreso.FechaCaducidad
        Me.CantidadImportada = _DetalleIngreso.CantidadImportada
        Me.CantidadPedida = _DetalleIngreso.CantidadPedida
        Me.CantidadRecibida = _DetalleIngreso.CantidadRecibida
        Me.CantidadAduana = _DetalleIngreso.CantidadAduana
        Me.Precio = _DetalleIngreso.Precio
        Me.Costo = _DetalleIngreso.Costo
        Me.Importe = _DetalleIngreso.Importe
        Me.IVA = _DetalleIngreso.IVA
        Me.IEPS = _DetalleIngreso.IEPS
        Me.Observacion = _DetalleIngreso.Observacion
        Me.Nota1 = _DetalleIngreso.Nota1
        Me.Nota2 = _DetalleIngreso.Nota2

    End Sub

    ''' <summary>
    ''' Copies every transaction row of the detail line into HistTransDetalleIngreso with one INSERT
    ''' ... SELECT. It does not delete the rows it copies.
    ''' </summary>
    Private Sub _CopiaAHistorico()

        Dim Conexion As Object
        Dim strSQL As String

        Conexion = General_Module.TipoDB("strConnSQL")

        strSQL = "INSERT INTO HistTransDetalleIngreso(IDDocumentoIngreso,IDDetalleIngreso,FechaHora,IDUsuario,"
        strSQL &= " IDTipoTransaccion,IDCompania,IDProducto,IDEstadoIngreso,DocumentoAlternativo,LoteFabricante,LoteProveedor,"
        strSQL &= " FacturaOriginal,NumeroPartidaOriginal,FechaFactura,FechaCaducidad,CantidadImportada,CantidadPedida,"
        ' Precio, Importe, IVA and IEPS are not in either column list, so those values are not
        ' carried into the history table.
        strSQL &= " CantidadRecibida,CantidadAduana,Costo,Observacion,Nota1,Nota2)"

        strSQL &= " SELECT IDDocumentoIngreso,IDDetalleIngreso,FechaHora,IDUsuario,"
        strSQL &= " IDTipoTransaccion,IDCompania,IDProducto,IDEstadoIngreso,DocumentoAlternativo,LoteFabricante,LoteProveedor,"
        strSQL &= " FacturaOriginal,NumeroPartidaOriginal,FechaFactura,FechaCaducidad,CantidadImportada,CantidadPedida,"
        strSQL &= " CantidadRecibida,CantidadAduana,Costo,Observacion,Nota1,Nota2"
        strSQL &= " FROM TransDetalleIngreso"
        strSQL &= " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        strSQL &= " AND   IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString


        If _EsTransaccion Then
            Conexion.EjecutaDB(strSQL,Me.Comando)
        Else
            Conexion.EjecutaDB(strSQL)
        End If

        Me._Err = Conexion.Err
        Me._ErrorStr = Conexion.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns the earliest transaction timestamp of the document. With IDDetalleIngreso set to 0,
    ''' the minimum covers all detail lines of the document. The Date result is converted to String
    ''' by implicit conversion.
    ''' </summary>
    Private Function _FechaHoraMinimoRecibo() As String

        Dim Conexion As Object
        Dim strSql As String
        Dim dts As DataSet
        Dim drw As DataTable
        Dim dtResultado As String

        Conexion = General_Module.TipoDB("strConnSQL")

        strSql = "SELECT Min(FechaHora) AS dtFechaMinima"
        strSql &= " FROM TransDetalleIngreso"
        strSql &= " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"


        ' A nonzero detail number narrows the search to that one line, and 0 leaves the whole
        ' document, as in _SeleccionaBuscaGeneral.
        If Me.IDDetalleIngreso Then
            strSql &= " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If

        If _EsTransaccion Then
            dts = Conexion.SeleccionaDB(strSql, "TransDetalleIngreso", Me.Comando)
        Else
            dts = Conexion.SeleccionaDB(strSql, "TransDetalleIngreso")
        End If

        ' _Err/_ErrorStr are assigned from the connection on every call, so they reflect this
        ' query.
        _Err = Conexion.Err
        _ErrorStr = Conexion.ErrorStr
        ' The result stays Nothing when the query fails, when no row comes back, or when the
        ' aggregate is NULL because the document has no transactions.
        If Not (Conexion.err) Then
            drw = dts.Tables(0)

            If drw.Rows.Count > 0 Then
                ' Both branches of IIf are evaluated. The NULL test decides the result, and the
                ' chosen Date becomes a culture-dependent string when assigned to dtResultado.
                dtResultado = IIf(drw.Rows(0).IsNull("dtFechaMinima"), Nothing, drw.Rows(0).Item("dtFechaMinima"))
            End If
        End If

        If Not (dts Is Nothing) Then
            dts.Dispose()
            dts = Nothing
        End If

        If Not (drw Is Nothing) Then
            drw.Dispose()
            drw = Nothing
        End If

        Return dtResultado

    End Function

    ''' <summary>
    ''' Mirror of _FechaHoraMinimoRecibo using Max, with the same detail-number rule, string
    ''' conversion and Nothing results on error or no rows.
    ''' </summary>
    Private Function _FechaHoraMaximoRecibo() As String

        Dim Conexion As Object
        Dim strSql As String
        Dim dts As DataSet
        Dim drw As DataTable
        Dim dtResultado As String

        Conexion = General_Module.TipoDB("strConnSQL")

        strSql = "SELECT Max(FechaHora) AS dtFechaMaxima"
        strSql &= " FROM TransDetalleIngreso"
        strSql &= " WHERE IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"


        If Me.IDDetalleIngreso Then
            strSql &= " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If

        If _EsTransaccion Then
            dts = Conexion.SeleccionaDB(strSql, "TransDetalleIngreso", Me.Comando)
        Else
            dts = Conexion.SeleccionaDB(strSql, "TransDetalleIngreso")
        End If

        _Err = Conexion.Err
        _ErrorStr = Conexion.ErrorStr
        If Not (Conexion.err) Then
            drw = dts.Tables(0)

            If drw.Rows.Count > 0 Then
                dtResultado = IIf(drw.Rows(0).IsNull("dtFechaMaxima"), Nothing, drw.Rows(0).Item("dtFechaMaxima"))
            End If
        End If

        If Not (dts Is Nothing) Then
            dts.Dispose()
            dts = Nothing
        End If

        If Not (drw Is Nothing) Then
            drw.Dispose()
            drw = Nothing
        End If

        Return dtResultado

    End Function

    ''' <summary>
    ''' Resets the attempt counter on each public call, so every Agrega gets its own full allowance
    ''' of retries.
    ''' </summary>
    Public Sub Agrega()
        _Intento = 1
        _Agrega()
    End Sub

    ''' <summary>
    ''' Removes only the exact row whose five identifying values are currently set on the instance.
    ''' </summary>
    Public Sub Elimina()
      _Elimina()
    End Sub

    ''' <summary>
    ''' Removes all transaction rows of the current document and detail line.
    ''' </summary>
    Public Sub EliminaXDetalle()
      _EliminaXDetalle()
    End Sub


   Public Function Selecciona() As DataSet
      Return _Selecciona()
   End Function 

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function


    Public Function SeleccionaLlave() As DataSet
      Return _SeleccionaLlave
    End Function

    Public Function SeleccionaBusca() As DataSet
      Return _SeleccionaBusca
    End Function

    Public Sub SeleccionaProceso()
      _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
      Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Passes the same two field names, in the same order as TipoBusqueda and _ComboSeleccion, to
    ''' the inherited _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
      _ComboBusqueda("IDDocumentoIngreso" & "," & "IDDetalleIngreso",ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Call this before Agrega to take the detail-line values from an existing detail object.
    ''' </summary>
    Public Sub CopiaDetalle(ByVal _DetalleIngreso As DetalleIngreso_Class)
        _CopiaDetalle(_DetalleIngreso)
    End Sub

    Public Sub CopiaAHistorico()
        _CopiaAHistorico()
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of raising an error when no date can be read. Check Err to tell a
    ''' failed query apart from an empty result.
    ''' </summary>
    Public Function FechaHoraMinimoRecibo() As String
        Return _FechaHoraMinimoRecibo()
    End Function

    Public Function FechaHoraMaximoRecibo() As String
        Return _FechaHoraMaximoRecibo()
    End Function

End Class
