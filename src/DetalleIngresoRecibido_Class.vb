''' <summary>
''' Reads and writes rows of the DetalleIngresoRecibido table, each identified by the four-part key
''' IDDocumentoIngreso, IDDetalleIngreso, IDEstadoCalidad and IDBodega, by building SQL text from
''' the instance's properties. Callers set the key and quantity properties first, then call a public
''' method. That method forwards to a private one, which composes the statement and runs it through
''' the object returned by General_Module.TipoDB. Each database call copies that object's Err and
''' ErrorStr into the inherited _Err and _ErrorStr, so callers check those after every call.
''' Assigning Comando makes all later calls pass that command, so several operations can share one
''' caller-managed transaction.
''' </summary>
Public Class DetalleIngresoRecibido_Class
    Inherits EntidadGenerica_Class

#Region "Constantes Públicas"

#End Region

#Region "Variables Privadas"
    ''' <summary>
    ''' Holds the command passed to EjecutaDB and SeleccionaDB when _EsTransaccion is set; it is
    ''' kept as Object, so no type is enforced here.
    ''' </summary>
    Dim _Comando As Object
    ''' <summary>
    ''' Starts False and is set only by the Comando setter, never cleared, so once a command is
    ''' assigned every later call on this instance uses it.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False
    Dim _IDDocumentoIngreso As String
    Dim _IDDetalleIngreso As Integer
    Dim _IDBodega As Long
    Dim _IDEstadoCalidad As String
    Dim _CantidadRecibida As Double
    Dim _CantidadAduana As Double
    Dim _NombreEstadoCalidad As String
    Dim _NombreBodega As String
#End Region

#Region "Variables Públicas"
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Setting the command also turns on transaction mode, so the setter is the only switch
            ' between the two EjecutaDB and SeleccionaDB overloads used below.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
        End Set
    End Property
    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal value As Integer)
            _IDDetalleIngreso = value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Public Property CantidadRecibida() As Double
        Get
            ' Rounds on both read and write to General_Module.nDECIMALES places, so the SQL text
            ' and the loaded values carry at most that many decimals.
            Return Math.Round(_CantidadRecibida, General_Module.nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadRecibida = Math.Round(value, General_Module.nDECIMALES)
        End Set
    End Property

    Public Property CantidadAduana() As Double
        Get
            ' Uses the same rounding rule as CantidadRecibida, applied on both get and set.
            Return Math.Round(_CantidadAduana, General_Module.nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadAduana = Math.Round(value, General_Module.nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Has no setter; only _SeleccionaProceso fills it, from the EstadoCalidad join, so it stays
    ''' Nothing until a key lookup succeeds.
    ''' </summary>
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property

    ''' <summary>
    ''' Filled only by _SeleccionaProceso from the Bodega join, like NombreEstadoCalidad.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
#End Region

#Region "Enumeraciones"
    ''' <summary>
    ''' CuentaPorLlave is the only option, and it counts rows that match the full four-part key.
    ''' </summary>
    Public Enum OpcionCuenta As Integer
        CuentaPorLlave = 0
    End Enum

    Private Enum TipoBusqueda As Integer
        IDDocumentoIngreso
        IDDetalleIngreso
    End Enum

    ''' <summary>
    ''' The General members overwrite a column with the property value, and the others add the
    ''' property value to the stored column; RecibidaAduana adds to both columns in one statement.
    ''' </summary>
    Public Enum TipoModificacion As Integer
        GeneralRecibida
        GeneralAduana
        Recibida
        Aduana
        RecibidaAduana
    End Enum

#End Region

#Region "Funciones Privadas"
    ''' <summary>
    ''' Inserts one row built from all four key properties and both quantities, with the quantities
    ''' formatted in the invariant culture so the decimal separator is always a point. For example,
    ''' 2.5 becomes "2.5" and not "2,5".
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")

        Dim strSQL As String = "INSERT INTO DetalleIngresoRecibido (IDDocumentoIngreso, IDDetalleIngreso, IDEstadoCalidad, IDBodega,"
        strSQL &= " CantidadRecibida, CantidadAduana)"
        ' Doubling each single quote keeps the value inside its SQL literal. For example, O'Neil
        ' is written as 'O''Neil'.
        strSQL &= " VALUES ('" & Replace(IDDocumentoIngreso, "'", "''") & "',"
        strSQL &= IDDetalleIngreso.ToString & ",'"
        strSQL &= Replace(IDEstadoCalidad, "'", "''") & "',"
        strSQL &= IDBodega.ToString & ","
        strSQL &= CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL &= CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

        ' With a command assigned, the statement runs on that command, so it commits or rolls back
        ' with the caller's other work.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the row matching the full four-part key, so all four properties must be set before
    ''' calling.
    ''' </summary>
    Private Sub _Elimina()

        Dim objDB As Object = General_Module.TipoDB("strConnSQL")

        Dim strSQL As String = "DELETE FROM DetalleIngresoRecibido"
        strSQL &= " WHERE IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        strSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds an UPDATE whose SET clause depends on the mode, then limits it to the four-part key.
    ''' For example, with 10 stored and CantidadRecibida = 3, GeneralRecibida stores 3 while
    ''' Recibida stores 10 + 3 = 13.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As Integer)

        Dim objDB As Object = General_Module.TipoDB("strConnSQL")

        Dim strSQL As String = "UPDATE DetalleIngresoRecibido SET "
        Select Case CType(TipoModificacion, DetalleIngresoRecibido_Class.TipoModificacion)
            Case DetalleIngresoRecibido_Class.TipoModificacion.GeneralRecibida
                strSQL &= " CantidadRecibida = " & CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case DetalleIngresoRecibido_Class.TipoModificacion.GeneralAduana
                strSQL &= " CantidadAduana = " & CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case DetalleIngresoRecibido_Class.TipoModificacion.Recibida
                ' The stored column is wrapped by General_Module.FtoCampoCantidad before the
                ' addition, so the increment is applied to that expression rather than to the raw
                ' column name.
                strSQL &= " CantidadRecibida = " & General_Module.FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case DetalleIngresoRecibido_Class.TipoModificacion.Aduana
                strSQL &= " CantidadAduana = " & General_Module.FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case DetalleIngresoRecibido_Class.TipoModificacion.RecibidaAduana
                ' The trailing comma separates the two assignments, because this mode updates both
                ' quantities in one statement.
                strSQL &= " CantidadRecibida = " & General_Module.FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                strSQL &= " CantidadAduana = " & General_Module.FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Select
        strSQL &= " WHERE IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        strSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds ORDER BY text from CampoOrdena and TipoOrdena. In each comma-separated field, each
    ''' dotted part is stripped of existing brackets, gets any inner ']' doubled, and is re-bracketed.
    ''' For example, "P.Nombre" with "desc" becomes "[P].[Nombre] DESC", and "DIR.A, DIR.B" with "asc"
    ''' becomes "[DIR].[A], [DIR].[B] ASC".
    ''' </summary>
    Private Function _ExpresionOrden() As String
        Dim campos() As String = CStr(CampoOrdena).Trim().Split(","c)
        For j As Integer = 0 To campos.Length - 1
            Dim partes() As String = campos(j).Trim().Split("."c)
            For i As Integer = 0 To partes.Length - 1
                partes(i) = "[" & partes(i).Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
            Next
            campos(j) = String.Join(".", partes)
        Next
        Dim strDireccion As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' Any direction other than ASC or DESC falls back to ASC. For example, "descending"
        ' produces ASC.
        If strDireccion <> "ASC" AndAlso strDireccion <> "DESC" Then
            strDireccion = "ASC"
        End If
        Return String.Join(", ", campos) & " " & strDireccion
    End Function

    ''' <summary>
    ''' Returns every detail row of the document in IDDocumentoIngreso, joined to quality state,
    ''' warehouse, ingress detail and product for their names, CantidadPedida and totals. The inner
    ''' joins drop any row whose related record is missing.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIR.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, "
        ' Peso and Volumen multiply the product's unit value by CantidadAduana, with a null on
        ' either side treated as 0. For example, a unit weight of 2 and CantidadAduana of 5 give a
        ' Peso of 10.
        strSQL &= " DIR.IDBodega, B.Nombre AS NombreBodega, DI.CantidadPedida, DIR.CantidadRecibida, DIR.CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIR.CantidadAduana, 0) "
        strSQL &= " AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DIR.CantidadAduana, 0) AS Volumen"
        strSQL &= " FROM DetalleIngresoRecibido AS DIR INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON DIR.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Bodega AS B ON DIR.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " DetalleIngreso AS DI ON DIR.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIR.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL &= " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL &= " WHERE DIR.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        ' If either CampoOrdena or TipoOrdena is empty, the rows are ordered by the four key
        ' columns; a custom order is used only when both are set.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega"
        Else
            strSQL &= " ORDER BY " & _ExpresionOrden()
        End If
        Dim dtsEntidad As DataSet
        If _EsTransaccion Then
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido", Comando)
        Else
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Uses the same joined select as _Selecciona but filters on all four key columns and adds no
    ''' ORDER BY, so it returns at most the rows for one key.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT  DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIR.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, "
        strSQL &= " DIR.IDBodega, B.Nombre AS NombreBodega, DI.CantidadPedida, DIR.CantidadRecibida, DIR.CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIR.CantidadAduana, 0) "
        strSQL &= " AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DIR.CantidadAduana, 0) AS Volumen"
        strSQL &= " FROM DetalleIngresoRecibido AS DIR INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON DIR.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Bodega AS B ON DIR.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " DetalleIngreso AS DI ON DIR.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIR.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL &= " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL &= " WHERE DIR.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        strSQL &= " AND DIR.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL &= " AND DIR.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND DIR.IDBodega = " & IDBodega.ToString

        Dim dtsEntidad As DataSet
        If _EsTransaccion Then
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido", Comando)
        Else
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Matches _Selecciona except that it filters on the DetalleIngreso column, which the join
    ''' equates with the DetalleIngresoRecibido column.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT  DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIR.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, "
        strSQL &= " DIR.IDBodega, B.Nombre AS NombreBodega, DI.CantidadPedida, DIR.CantidadRecibida, DIR.CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIR.CantidadAduana, 0) "
        strSQL &= " AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DIR.CantidadAduana, 0) AS Volumen"
        strSQL &= " FROM DetalleIngresoRecibido AS DIR INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON DIR.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Bodega AS B ON DIR.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " DetalleIngreso AS DI ON DIR.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIR.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL &= " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL &= " WHERE DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega"
        Else
            strSQL &= " ORDER BY " & _ExpresionOrden()
        End If
        Dim dtsEntidad As DataSet
        If _EsTransaccion Then
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido", Comando)
        Else
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Adds a filter only for properties that are not Nothing, and "WHERE 1 = 1" lets each one
    ''' start with AND. Zero numbers and empty strings count as absent, so a search for
    ''' CantidadAduana 0 adds no filter on that column.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIR.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, "
        strSQL &= " DIR.IDBodega, B.Nombre AS NombreBodega, DI.CantidadPedida, DIR.CantidadRecibida, DIR.CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIR.CantidadAduana, 0) "
        strSQL &= " AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DIR.CantidadAduana, 0) AS Volumen"
        strSQL &= " FROM DetalleIngresoRecibido AS DIR INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON DIR.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Bodega AS B ON DIR.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " DetalleIngreso AS DI ON DIR.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIR.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL &= " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL &= " WHERE 1 = 1"
        If IDDocumentoIngreso <> Nothing Then
            strSQL &= " AND DIR.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If
        If IDDetalleIngreso <> Nothing Then
            strSQL &= " AND DIR.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL &= " AND DIR.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If
        If IDBodega <> Nothing Then
            strSQL &= " AND DIR.IDBodega = " & IDBodega.ToString
        End If
        If CantidadRecibida <> Nothing Then
            strSQL &= " AND DIR.CantidadRecibida = " & CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        If CantidadAduana <> Nothing Then
            strSQL &= " AND DIR.CantidadAduana = " & CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso, DIR.IDEstadoCalidad, DIR.IDBodega"
        Else
            strSQL &= " ORDER BY " & _ExpresionOrden()
        End If
        Dim dtsEntidad As DataSet
        If _EsTransaccion Then
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido", Comando)
        Else
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Loads the row for the current key into this instance's properties, including the two
    ''' read-only names. When no row matches, it sets _Err and an error message naming the entity
    ''' and all four key values.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsEntidad As DataSet = _SeleccionaLlave()
        Dim dtbEntidad As DataTable
        ' If the query itself failed, the properties are left unchanged and _Err keeps the
        ' helper's error.
        If Not _Err Then
            dtbEntidad = dtsEntidad.Tables(0)

            If dtbEntidad.Rows.Count > 0 Then
                IDDocumentoIngreso = dtbEntidad.Rows(0)("IDDocumentoIngreso")
                IDDetalleIngreso = dtbEntidad.Rows(0)("IDDetalleIngreso")
                IDEstadoCalidad = dtbEntidad.Rows(0)("IDEstadoCalidad")
                _NombreEstadoCalidad = dtbEntidad.Rows(0)("NombreEstadoCalidad")
                IDBodega = dtbEntidad.Rows(0)("IDBodega")
                _NombreBodega = dtbEntidad.Rows(0)("NombreBodega")
                ' These assignments go through the property setters, so the loaded quantities are
                ' rounded again to nDECIMALES.
                CantidadRecibida = dtbEntidad.Rows(0)("CantidadRecibida")
                CantidadAduana = dtbEntidad.Rows(0)("CantidadAduana")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & "DetalleIngresoRecibido" & " para el " & "IDDocumentoIngreso" & " " & _IDDocumentoIngreso & " y IDDetalleIngreso " & _IDDetalleIngreso.ToString & " y IDEstadoCalidad " & _IDEstadoCalidad & " y IDBodega " & _IDBodega.ToString
            End If
        End If
        ' The dataset and table are disposed on every path; dtbEntidad is still Nothing when the
        ' query failed, which the check allows for.
        If Not dtsEntidad Is Nothing Then
            dtsEntidad.Dispose()
            dtsEntidad = Nothing
        End If
        If Not dtbEntidad Is Nothing Then
            dtbEntidad.Dispose()
            dtbEntidad = Nothing
        End If
    End Sub

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

    End Function

    ''' <summary>
    ''' Returns the count query for the chosen option; only CuentaPorLlave builds text, matching the
    ''' same four key columns as _Elimina and _Modifica.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As DetalleIngresoRecibido_Class.OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta

            Case DetalleIngresoRecibido_Class.OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM DetalleIngresoRecibido"
                _CreaCuentaCondicion &= " WHERE IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
                _CreaCuentaCondicion &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                _CreaCuentaCondicion &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
                _CreaCuentaCondicion &= " AND IDBodega = " & IDBodega.ToString
        End Select
    End Function

    ''' <summary>
    ''' Runs the count query and returns the nRegistros value of its first row. The result stays 0
    ''' when the query fails, returns no rows or returns a null count.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As DetalleIngresoRecibido_Class.OpcionCuenta) As Double

        Dim nRegistros As Integer = 0
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")
        Dim cadOuter As String = General_Module.CadenaOuter

        Dim strSQL As String
        strSQL &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        Dim dtsEntidad As DataSet
        Dim dtbEntidad As DataTable
        If _EsTransaccion Then
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido", Comando)
        Else
            dtsEntidad = objDB.SeleccionaDB(strSQL, "DetalleIngresoRecibido")
        End If
        ' _Err and _ErrorStr are copied from the database object on both success and failure.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        If Not objDB.err Then
            dtbEntidad = dtsEntidad.Tables(0)
            If dtbEntidad.Rows.Count > 0 Then
                ' A null count passes Nothing to an Integer, which becomes 0.
                nRegistros = IIf(dtbEntidad.Rows(0).IsNull("nRegistros"), Nothing, dtbEntidad.Rows(0)("nRegistros"))
            End If
        End If

        If Not dtsEntidad Is Nothing Then
            dtsEntidad.Dispose()
            dtsEntidad = Nothing
        End If
        If Not dtbEntidad Is Nothing Then
            dtbEntidad.Dispose()
            dtbEntidad = Nothing
        End If
        Return nRegistros
    End Function
#End Region

#Region "Funciones Públicas"
    ''' <summary>
    ''' Callers set all four key properties and both quantities before calling, then check _Err for
    ''' the outcome.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' The enum value passes to _Modifica as an Integer and is converted back there to choose the
    ''' SET clause.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As DetalleIngresoRecibido_Class.TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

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
    ''' Fills the properties from the database for the key already set; call this before reading
    ''' NombreEstadoCalidad or NombreBodega.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Passes the column name IDDocumentoIngreso and the control to _ComboBusqueda. The control is
    ''' passed ByRef, so the callee may replace the caller's reference.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDDocumentoIngreso", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' The count arrives from _CuentaPorCondicion as an Integer and is returned widened to Double.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As DetalleIngresoRecibido_Class.OpcionCuenta) As Double

        Return _CuentaPorCondicion(OpcionCuenta)

    End Function
#End Region

End Class
