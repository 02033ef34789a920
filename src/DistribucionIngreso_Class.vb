' Maps rows of the DistribucionIngreso table, each of which splits one line of an incoming
' document (IDDocumentoIngreso plus IDDetalleIngreso) across a destination and a warehouse, to
' properties, and builds the SQL that inserts, updates, deletes, selects and counts those rows.
' Each public method only forwards to a private one. The private method gets a database object
' from TipoDB, builds a SQL string from the current property values, runs it through EjecutaDB or
' SeleccionaDB, and copies DB.Err and DB.ErrorStr into the error fields. Callers therefore set the
' key properties, and any values, before calling, and read success or failure from those fields
' afterward. Once Comando has been assigned, every later statement on the instance runs with that
' command, so several operations share one transaction.
Option Explicit On
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Configuration

Public Class DistribucionIngreso_Class

    Inherits EntidadGenerica_Class

#Region "Enumeraciones"

    ''' <summary>
    ''' Chooses the WHERE clause built by _CreaCadenaElimina; DocumentoDetalle removes every
    ''' destination and warehouse row of one document line.
    ''' </summary>
    Enum TipoElimina

        DocumentoDetalle

    End Enum

    ''' <summary>
    ''' Selects what _Modifica(Integer) writes. The General values overwrite one quantity with the
    ''' property value. Pedida, Recibida and Aduana add the property value to the stored quantity.
    ''' RecibidaAduana adds to both the received and the customs quantities in one statement.
    ''' </summary>
    Enum TipoModificacion

        GeneralPedida

        GeneralRecibida

        GeneralAduana

        Pedida

        Recibida

        Aduana

        RecibidaAduana
    End Enum

    ''' <summary>
    ''' Selects which query _CreaCondicion returns for Selecciona(OpcionConsulta): all rows of one
    ''' document line, or only the rows of one line and warehouse that still have quantity pending.
    ''' </summary>
    Enum OpcionConsulta

        SeleccionaDestinos

        SeleccionaPorRecibir

    End Enum

    ''' <summary>
    ''' Selects the statement built by _CreaCuentaCondicion. The first three options count rows at
    ''' different key depths, while CuentaCantidadPedida returns a pending quantity rather than a
    ''' row count.
    ''' </summary>
    Enum OpcionCuenta

        CuentaPorLlave

        CuentaDocumentoIngreso

        CuentaDetalleIngreso

        CuentaCantidadPedida

    End Enum

    Private Enum TipoBusqueda

        IDDocumentoIngreso

        IDDetalleIngreso

    End Enum

#End Region

#Region "Variables"

    ''' <summary>
    ''' Command object that the DB layer receives as its last argument so that statements join an
    ''' open transaction; it is only meaningful after the setter has run.
    ''' </summary>
    Private _Comando As Object

    ''' <summary>
    ''' Set to True by the Comando setter and never reset, so the whole instance stays in
    ''' transaction mode for its lifetime.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

#End Region

#Region "Propiedades"

    ' Comando 
    '  Uso: Se utiliza cuando se necesita que 2 o más operaciones sean consideradas como 1 sola
    '       para el control de transacciones
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Assigning any value, Nothing included, switches the instance to the overload of
            ' EjecutaDB and SeleccionaDB that takes the command.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' First part of the four-part key (document, line, destination, warehouse); as a string, it is
    ''' quoted and passed through _Comillas wherever it enters SQL.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
        End Set
    End Property

    ''' <summary>
    ''' Second key part; it is appended to SQL as a bare number, and 0 means "not set" for
    ''' SeleccionaBuscaGeneral.
    ''' </summary>
    Private _IDDetalleIngreso As Integer
    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal value As Integer)
            _IDDetalleIngreso = value
        End Set
    End Property

    ''' <summary>
    ''' Third key part; it is quoted like IDDocumentoIngreso. One configured project sorts it with
    ''' CONVERT(INT, ...), so there its values must be numeric text.
    ''' </summary>
    Private _IDDestino As String
    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal value As String)
            _IDDestino = value
        End Set
    End Property

    ''' <summary>
    ''' Fourth key part; it is written as a bare number, and 0 means "not set" in
    ''' SeleccionaBuscaGeneral.
    ''' </summary>
    Private _IDBodega As Long
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    ''' <summary>
    ''' Optional lot code; Nothing or an empty string is written as SQL NULL by _Agrega and
    ''' _Modifica.
    ''' </summary>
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

    ''' <summary>
    ''' Quantity is rounded to nDECIMALES both when stored and when read, so the SQL text built from
    ''' it never carries more decimals than that.
    ''' </summary>
    Private _CantidadPedida As Double
    Public Property CantidadPedida() As Double
        Get
            Return Math.Round(_CantidadPedida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadPedida = Math.Round(value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Rounded like CantidadPedida; a value of 0 is written as NULL by _Agrega and the full
    ''' _Modifica.
    ''' </summary>
    Private _CantidadRecibida As Double
    Public Property CantidadRecibida() As Double
        Get
            Return Math.Round(_CantidadRecibida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadRecibida = Math.Round(value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Rounded like CantidadPedida; 0 becomes NULL on insert and full update, and the Peso and
    ''' Volumen columns of the queries are computed from it.
    ''' </summary>
    Private _CantidadAduana As Double
    Public Property CantidadAduana() As Double
        Get
            Return Math.Round(_CantidadAduana, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadAduana = Math.Round(value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Filled only by SeleccionaProceso from the joined Destino row; there is no setter, so it
    ''' stays Nothing until a successful load.
    ''' </summary>
    Private _NombreDestino As String
    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
    End Property

    ''' <summary>
    ''' Filled only by SeleccionaProceso from the joined Bodega row.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    ''' <summary>
    ''' Project name read in the constructor; it chooses the default ORDER BY in
    ''' _CreaCadenaSeleccionaPorRecibir and _SeleccionaBuscaGeneral.
    ''' </summary>
    Private _Proyecto As String

#End Region

#Region "Métodos"

    ' Duplica las comillas simples para incluir un valor dentro de una cadena SQL
    Private Function _Comillas(ByVal Valor As String) As String

        ' Doubling each single quote keeps a value inside its SQL string literal; for example, a'b
        ' becomes a''b, so the quote does not end the literal early.
        Return Replace(Valor, "'", "''")

    End Function

    ' Indica si el campo de ordenamiento es un nombre de columna y el tipo es ASC o DESC
    Private Function _OrdenValido() As Boolean

        ' CampoOrdena and TipoOrdena are read as objects and converted with CStr, so any type that
        ' CStr accepts can reach here.
        Dim strCampo As String = Trim(CStr(CampoOrdena))
        Dim strTipo As String = UCase(Trim(CStr(TipoOrdena)))

        ' The column name must be word characters, optionally bracketed, with dot-separated parts.
        ' So D.Nombre or [DIn].[IDBodega] pass, and an expression such as CONVERT(INT,x) fails.
        ' The direction is compared case-insensitively, so "desc" passes, but the original text,
        ' not the uppercased copy, is later appended to the ORDER BY.
        Return System.Text.RegularExpressions.Regex.IsMatch(strCampo, "^\[?\w+\]?(\.\[?\w+\]?)*$") AndAlso _
            (strTipo = "ASC" OrElse strTipo = "DESC")

    End Function

    Private Sub _Agrega()

        Dim DB As Object, strSQL As String

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Column order here must match the VALUES list built below, one value per column in the
        ' same sequence.
        strSQL = "INSERT INTO DistribucionIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega,"
        strSQL += " LoteFabricante,LoteProveedor, CantidadPedida, CantidadRecibida, CantidadAduana)"
        ' The two string keys are quoted and passed through _Comillas, while the two numeric keys
        ' are appended through ToString without quotes.
        strSQL += " VALUES ('" & _Comillas(IDDocumentoIngreso) & "',"
        strSQL += IDDetalleIngreso.ToString & ",'"
        strSQL += _Comillas(IDDestino) & "',"
        strSQL += IDBodega.ToString & ","
        ' Because VB treats an empty string as equal to Nothing, both an unset and an empty lot
        ' are stored as NULL rather than as an empty string.
        strSQL += IIf(LoteFabricante = Nothing, "NULL", "'" & _Comillas(LoteFabricante) & "'") + ","
        strSQL += IIf(LoteProveedor = Nothing, "NULL", "'" & _Comillas(LoteProveedor) & "'") + ","
        ' CantidadPedida is always written as a number, even when it is 0, unlike the received and
        ' customs quantities.
        strSQL += CantidadPedida.ToString & ","
        ' A 0 here becomes NULL, so a row inserted with nothing received reads back as 0 only
        ' through the ISNULL calls in the SELECT statements.
        strSQL += IIf(CantidadRecibida = 0, "NULL", CantidadRecibida.ToString) + ","
        strSQL += IIf(CantidadAduana = 0, "NULL", CantidadAduana.ToString) + ")"

        ' Passing Comando lets this insert commit or roll back with the other statements that
        ' share the same command.
        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            DB.EjecutaDB(strSQL, Comando)

        Else

            ' Ejecuta sin Comando (todavía sin transacciones)
            DB.EjecutaDB(strSQL)

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        ' The error state is copied after every statement, so a caller that runs several
        ' operations must check it after each one; a later success overwrites an earlier failure.
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes exactly one row, matched on all four key parts; if no row matches, the statement
    ''' simply affects nothing, and only the DB layer's error state is reported.
    ''' </summary>
    Private Sub _Elimina()

        Dim DB As Object, strSQL As String

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Construye cadena SQL
        strSQL = "DELETE FROM DistribucionIngreso"
        strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
        strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL += " AND IDDestino = '" & _Comillas(IDDestino) & "'"
        strSQL += " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            DB.EjecutaDB(strSQL, Comando)

        Else

            ' Ejecuta sin Comando (todavía sin transacciones)
            DB.EjecutaDB(strSQL)

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns a DELETE for the chosen option. With no Case matched, the string has no WHERE clause
    ''' at all, so any new enum value needs its own Case here.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoElimina As TipoElimina)

        Dim strSQL As String = "DELETE FROM DistribucionIngreso"

        Select Case TipoElimina

            Case LORSANIX.DistribucionIngreso_Class.TipoElimina.DocumentoDetalle

                strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
                strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Deletes by the partial key chosen in TipoElimina, for example every destination and
    ''' warehouse of one document line, using the same transaction rules as the other statements.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoElimina As TipoElimina)

        Dim DB As Object, strSQL As String

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Construye cadena SQL
        strSQL = _CreaCadenaElimina(TipoElimina)

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            DB.EjecutaDB(strSQL, Comando)

        Else

            ' Ejecuta sin Comando (todavía sin transacciones)
            DB.EjecutaDB(strSQL)

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    '
    ' Modifica ALL FIELDS
    '
    Private Sub _Modifica()

        ' Overwrites every non-key column of the row identified by all four keys with the current
        ' property values, so properties must be loaded first, for example by SeleccionaProceso,
        ' or unset fields will be written as NULL or 0.
        Dim DB As Object, strSQL As String

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Construye cadena SQL
        ' ALTERAR ORDEN: segun orden de la tabla
        strSQL = "UPDATE DistribucionIngreso SET "
        ' Lots that are Nothing or empty are written as NULL, mirroring _Agrega.
        strSQL += " LoteFabricante = " + IIf(LoteFabricante = Nothing, "NULL", "'" & _Comillas(LoteFabricante) & "'") + ","
        strSQL += " LoteProveedor = " + IIf(LoteProveedor = Nothing, "NULL", "'" & _Comillas(LoteProveedor) & "'") + ","
        strSQL += " CantidadPedida = " & CantidadPedida.ToString & ","
        ' A received or customs quantity of 0 is written as NULL, the same convention as the
        ' insert.
        strSQL += " CantidadRecibida = " + IIf(CantidadRecibida = 0, "NULL", CantidadRecibida.ToString) + ","
        strSQL += " CantidadAduana= " + IIf(CantidadAduana = 0, "NULL", CantidadAduana.ToString)

        strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
        strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL += " AND IDDestino = '" & _Comillas(IDDestino) & "'"
        strSQL += " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            DB.EjecutaDB(strSQL, Comando)

        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            DB.EjecutaDB(strSQL)
        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds a single-column UPDATE keyed on all four key parts. The column and the way it is
    ''' changed depend on TipoModificacion, which arrives as an Integer from the public enum
    ''' overload.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As Integer)

        Dim DB As Object, strSQL As String
  
        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Construye cadena SQL
        strSQL = "UPDATE DistribucionIngreso SET "

        Select Case TipoModificacion

            ' The General cases assign the property value directly; for example, with
            ' CantidadPedida = 8, the stored value becomes 8 whatever it was.
            Case LORSANIX.DistribucionIngreso_Class.TipoModificacion.GeneralPedida

                ' Modifica General
                strSQL += " CantidadPedida = " & CantidadPedida.ToString

            Case LORSANIX.DistribucionIngreso_Class.TipoModificacion.GeneralRecibida

                ' Modifica General
                strSQL += " CantidadRecibida = " & CantidadRecibida.ToString

            Case LORSANIX.DistribucionIngreso_Class.TipoModificacion.GeneralAduana

                ' Modifica General
                strSQL += " CantidadAduana = " & CantidadAduana.ToString

            ' Increments rather than replaces. With a stored CantidadPedida of 10 and a property
            ' of 5, the row ends at 15; a negative property value subtracts.
            Case LORSANIX.DistribucionIngreso_Class.TipoModificacion.Pedida

                ' Modifica Pedida
                strSQL += " CantidadPedida = CantidadPedida + " & CantidadPedida.ToString

            ' The stored column is wrapped by FtoCampoCantidad before the addition, unlike the
            ' Pedida case, which adds directly to the column.
            Case LORSANIX.DistribucionIngreso_Class.TipoModificacion.Recibida

                ' Modifica Recibida
                strSQL += " CantidadRecibida = " & FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString

            Case LORSANIX.DistribucionIngreso_Class.TipoModificacion.Aduana

                ' Modifica Aduana
                strSQL += " CantidadAduana = " & FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString

            ' Builds two assignments separated by a comma, so received and customs quantities
            ' change together in one statement.
            Case LORSANIX.DistribucionIngreso_Class.TipoModificacion.RecibidaAduana

                ' Modifica Recibida
                strSQL += " CantidadRecibida = " & FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString + ","

                ' Modifica Aduana
                strSQL += " CantidadAduana = " & FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString

        End Select

        ' The WHERE clause is shared by every case, so each adjustment applies to one row
        ' identified by the full key.
        strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
        strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL += " AND IDDestino = '" & _Comillas(IDDestino) & "'"
        strSQL += " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            DB.EjecutaDB(strSQL, Comando)

        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            DB.EjecutaDB(strSQL)

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns every distribution row of one document, joined to its destination, warehouse,
    ''' document line and product.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim DB As Object, strSQL As String
        Dim dtsResultado As DataSet

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Peso and Volumen are the product's unit weight and volume times the customs quantity;
        ' for example, Peso 2.5 and CantidadAduana 4 give 10. A NULL on either side gives 0.
        strSQL = "SELECT DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIn.IDDestino, D.Nombre AS NombreDestino, DIn.IDBodega, "
        strSQL += " B.Nombre AS NombreBodega, DIn.LoteFabricante, DIn.LoteProveedor, DIn.CantidadPedida, ISNULL(DIn.CantidadRecibida, 0) AS CantidadRecibida, "
        strSQL += " ISNULL(DIn.CantidadAduana, 0) AS CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL += " * ISNULL(DIn.CantidadAduana, 0) AS Volumen"
        ' Because these are INNER JOINs, a distribution row with no matching Destino, Bodega,
        ' DetalleIngreso or Producto row is left out of the result.
        strSQL += " FROM DistribucionIngreso AS DIn INNER JOIN"
        strSQL += " Destino AS D ON DIn.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Bodega AS B ON DIn.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " DetalleIngreso AS DI ON DIn.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIn.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL += " WHERE DIn.IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"

        ' The default key order is used when either sort field is Nothing or when _OrdenValido
        ' rejects them; only a validated column and direction are appended.
        If CampoOrdena = Nothing Or _
            TipoOrdena = Nothing OrElse _
            Not _OrdenValido() Then

            strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DIn.IDDestino, DIn.IDBodega"
        Else

            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso", Comando)

        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso")

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return dtsResultado

    End Function

    ''' <summary>
    ''' Builds the same joined query as _Selecciona but narrows it to one document line, giving that
    ''' line's split across all destinations and warehouses.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDestinos() As String

        Dim strSQL As String = "SELECT DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIn.IDDestino, D.Nombre AS NombreDestino, DIn.IDBodega, "
        strSQL += " B.Nombre AS NombreBodega, DIn.LoteFabricante, DIn.LoteProveedor, DIn.CantidadPedida, ISNULL(DIn.CantidadRecibida, 0) AS CantidadRecibida, "
        strSQL += " ISNULL(DIn.CantidadAduana, 0) AS CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL += " * ISNULL(DIn.CantidadAduana, 0) AS Volumen"
        strSQL += " FROM DistribucionIngreso AS DIn INNER JOIN"
        strSQL += " Destino AS D ON DIn.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Bodega AS B ON DIn.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " DetalleIngreso AS DI ON DIn.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIn.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL += " WHERE DIn.IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
        strSQL += " AND DIn.IDDetalleIngreso = " & IDDetalleIngreso.ToString

        If CampoOrdena = Nothing Or _
            TipoOrdena = Nothing OrElse _
            Not _OrdenValido() Then

            strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DIn.IDDestino, DIn.IDBodega"
        Else

            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Lists the rows of one document line and warehouse whose ordered quantity still exceeds the
    ''' received quantity. For example, ordered 10 with received 6 is listed, while ordered 10 with
    ''' received 10 is not.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorRecibir() As String

        Dim strSQL As String = "SELECT DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIn.IDDestino, D.Nombre AS NombreDestino, DIn.IDBodega, "
        strSQL += " B.Nombre AS NombreBodega, DIn.LoteFabricante, DIn.LoteProveedor, DIn.CantidadPedida, ISNULL(DIn.CantidadRecibida, 0) AS CantidadRecibida, "
        strSQL += " ISNULL(DIn.CantidadAduana, 0) AS CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL += " * ISNULL(DIn.CantidadAduana, 0) AS Volumen"
        strSQL += " FROM DistribucionIngreso AS DIn INNER JOIN"
        strSQL += " Destino AS D ON DIn.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Bodega AS B ON DIn.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " DetalleIngreso AS DI ON DIn.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIn.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL += " WHERE DIn.IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
        strSQL += " AND DIn.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL += " AND DIn.IDBodega = " & IDBodega.ToString
        ' The received side goes through FtoCampoCantidad; the column alone may be NULL, because
        ' _Agrega stores 0 as NULL.
        strSQL += " AND DIn.CantidadPedida > " & FtoCampoCantidad("DIn.CantidadRecibida")

        If CampoOrdena = Nothing Or _
            TipoOrdena = Nothing OrElse _
            Not _OrdenValido() Then

            ' For one configured project value, destinations are sorted numerically through
            ' CONVERT(INT, ...), so "10" follows "9" rather than "1"; every other value sorts
            ' IDDestino as text.
            Select Case _Proyecto

                Case "VELLERA"

                    strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DIn.IDDestino, DIn.IDBodega"

                Case "LANLATIX"

                    strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, CONVERT(INT,DIn.IDDestino), DIn.IDBodega"

                Case Else

                    strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DIn.IDDestino, DIn.IDBodega"

            End Select

        Else

            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Maps an OpcionConsulta value to the query string built for it. cadOuter is accepted but does
    ''' not alter either query.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As LORSANIX.DistribucionIngreso_Class.OpcionConsulta, ByVal cadOuter As String) As String

        Dim strSQL As String

        Select Case OpcionConsulta

            Case LORSANIX.DistribucionIngreso_Class.OpcionConsulta.SeleccionaDestinos

                strSQL = _CreaCadenaSeleccionaDestinos()

            Case LORSANIX.DistribucionIngreso_Class.OpcionConsulta.SeleccionaPorRecibir

                strSQL = _CreaCadenaSeleccionaPorRecibir()

        End Select

        Return strSQL

    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet

        ' strSQL starts as Nothing, and appending the built query to it yields just that query.
        Dim DB As Object, cadOuter, strSQL As String
        Dim dtsResultado As DataSet

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Detecta si existe tabla externa (outer)
        cadOuter = CadenaOuter()

        ' Construye cadena SQL
        strSQL += _CreaCondicion(OpcionConsulta, cadOuter)

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso", Comando)

        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso")
        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return dtsResultado

    End Function

    ''' <summary>
    ''' Fetches the single row matching all four key parts, with the same joined columns as the
    ''' other queries and no ORDER BY; SeleccionaProceso uses it to load the instance.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim DB As Object, strSQL As String
        Dim dtsResultado As DataSet

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Construye cadena SQL
        strSQL = "SELECT DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIn.IDDestino, D.Nombre AS NombreDestino, DIn.IDBodega, "
        strSQL += " B.Nombre AS NombreBodega, DIn.LoteFabricante, DIn.LoteProveedor, DIn.CantidadPedida, ISNULL(DIn.CantidadRecibida, 0) AS CantidadRecibida, "
        strSQL += " ISNULL(DIn.CantidadAduana, 0) AS CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL += " * ISNULL(DIn.CantidadAduana, 0) AS Volumen"
        strSQL += " FROM DistribucionIngreso AS DIn INNER JOIN"
        strSQL += " Destino AS D ON DIn.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Bodega AS B ON DIn.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " DetalleIngreso AS DI ON DIn.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIn.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL += " WHERE DIn.IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
        strSQL += " AND DIn.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        strSQL += " AND DIn.IDDestino = '" & _Comillas(IDDestino) & "'"
        strSQL += " AND DIn.IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso", Comando)

        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso")

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return dtsResultado

    End Function

    ''' <summary>
    ''' Same result as _Selecciona, but the filter is written against DI.IDDocumentoIngreso. The
    ''' join condition makes that equal to DIn.IDDocumentoIngreso, so the rows returned match.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim DB As Object, strSQL As String
        Dim dtsResultado As DataSet

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Construye cadena SQL
        strSQL = " SELECT DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIn.IDDestino, D.Nombre AS NombreDestino, DIn.IDBodega, "
        strSQL += " B.Nombre AS NombreBodega, DIn.LoteFabricante, DIn.LoteProveedor, DIn.CantidadPedida, ISNULL(DIn.CantidadRecibida, 0) AS CantidadRecibida, "
        strSQL += " ISNULL(DIn.CantidadAduana, 0) AS CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL += " * ISNULL(DIn.CantidadAduana, 0) AS Volumen"
        strSQL += " FROM DistribucionIngreso AS DIn INNER JOIN"
        strSQL += " Destino AS D ON DIn.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Bodega AS B ON DIn.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " DetalleIngreso AS DI ON DIn.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIn.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL += " WHERE DI.IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"

        If CampoOrdena = Nothing Or _
            TipoOrdena = Nothing OrElse _
            Not _OrdenValido() Then

            strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DIn.IDDestino, DIn.IDBodega"
        Else

            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso", Comando)

        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso")

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return dtsResultado

    End Function

    ''' <summary>
    ''' Builds a query-by-example search. Starting with WHERE 1 = 1 lets each condition below be
    ''' appended with AND, whether or not earlier ones were added.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim DB As Object, strSQL As String
        Dim dtsResultado As DataSet

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Construye cadena SQL
        strSQL = "SELECT DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DI.IDProducto, P.Nombre AS NombreProducto, DIn.IDDestino, D.Nombre AS NombreDestino, DIn.IDBodega, "
        strSQL += " B.Nombre AS NombreBodega, DIn.LoteFabricante, DIn.LoteProveedor, DIn.CantidadPedida, ISNULL(DIn.CantidadRecibida, 0) AS CantidadRecibida, "
        strSQL += " ISNULL(DIn.CantidadAduana, 0) AS CantidadAduana, ISNULL(P.Peso, 0) * ISNULL(DIn.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) "
        strSQL += " * ISNULL(DIn.CantidadAduana, 0) AS Volumen"
        strSQL += " FROM DistribucionIngreso AS DIn INNER JOIN"
        strSQL += " Destino AS D ON DIn.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Bodega AS B ON DIn.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " DetalleIngreso AS DI ON DIn.IDDocumentoIngreso = DI.IDDocumentoIngreso AND DIn.IDDetalleIngreso = DI.IDDetalleIngreso INNER JOIN"
        strSQL += " Producto AS P ON DI.IDCompania = P.IDCompania AND DI.IDProducto = P.IDProducto"
        strSQL += " WHERE 1 = 1"

        ' A property is used as a filter only when it differs from Nothing, which for strings also
        ' excludes empty text and for numbers excludes 0. For example, setting only IDBodega = 3
        ' returns every row of warehouse 3.
        If IDDocumentoIngreso <> Nothing Then

            strSQL += " AND DIn.IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
        End If

        If IDDetalleIngreso <> Nothing Then

            strSQL += " AND DIn.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        End If

        If IDDestino <> Nothing Then

            strSQL += " AND DIn.IDDestino = '" & _Comillas(IDDestino) & "'"
        End If

        If IDBodega <> Nothing Then

            strSQL += " AND DIn.IDBodega = " & IDBodega.ToString

        End If

        If LoteFabricante <> Nothing Then

            strSQL += " AND DIn.LoteFabricante = '" & _Comillas(LoteFabricante) & "'"

        End If

        If LoteProveedor <> Nothing Then

            strSQL += " AND DIn.LoteProveedor = '" & _Comillas(LoteProveedor) & "'"

        End If


        ' A received or customs quantity of 0 adds no filter, so rows stored with 0 or NULL cannot
        ' be searched for here; CantidadPedida is never used as a filter.
        If CantidadRecibida <> Nothing Then

            strSQL += " AND DIn.CantidadRecibida = " & CantidadRecibida.ToString

        End If

        If CantidadAduana <> Nothing Then

            strSQL += " AND DIn.CantidadAduana = " & CantidadAduana.ToString

        End If

        If CampoOrdena = Nothing Or _
            TipoOrdena = Nothing OrElse _
            Not _OrdenValido() Then

            Select Case _Proyecto

                Case "VELLERA"

                    strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DIn.IDDestino, DIn.IDBodega"

                Case "LANLATIX"

                    strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, CONVERT(INT,DIn.IDDestino), DIn.IDBodega"

                Case Else

                    strSQL += " ORDER BY DIn.IDDocumentoIngreso, DIn.IDDetalleIngreso, DIn.IDDestino, DIn.IDBodega"

            End Select

        Else

            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso", Comando)

        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            dtsResultado = DB.SeleccionaDB(strSQL, "DistribucionIngreso")

        End If

        ' Actualiza el valor de las variables de error
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return dtsResultado

    End Function

    ''' <summary>
    ''' Loads the instance from the database by its full key: SeleccionaLlave runs, and on success
    ''' the first row's columns are copied into the properties, including the read-only destination
    ''' and warehouse names.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim dtsDistribucionIngreso As DataSet
        Dim dtrDistribucionIngreso As DataTable

        ' Obtiene los datos de la Distribucion Ingreso por medio de la llave primaria
        dtsDistribucionIngreso = _SeleccionaLlave()

        ' If the query itself failed, _Err is already set from DB.Err and the properties are left
        ' untouched.
        If Not _Err Then

            ' Apuntador hacia la tabla DistribucionIngreso
            dtrDistribucionIngreso = dtsDistribucionIngreso.Tables(0)

            If dtrDistribucionIngreso.Rows.Count > 0 Then

                ' La consulta regresó 1 o más registros

                ' Transfiere las propiedades de la base de datos a la clase DistribucionIngreso
                IDDocumentoIngreso = dtrDistribucionIngreso.Rows(0).Item("IDDocumentoIngreso")
                IDDetalleIngreso = dtrDistribucionIngreso.Rows(0).Item("IDDetalleIngreso")
                IDDestino = dtrDistribucionIngreso.Rows(0).Item("IDDestino")
                _NombreDestino = dtrDistribucionIngreso.Rows(0).Item("NombreDestino")
                IDBodega = dtrDistribucionIngreso.Rows(0).Item("IDBodega")
                _NombreBodega = dtrDistribucionIngreso.Rows(0).Item("NombreBodega")

                ' A NULL lot becomes Nothing. The quantity checks below behave the same way, but
                ' the key query already returns 0 through ISNULL for received and customs
                ' quantities.
                LoteFabricante = IIf(dtrDistribucionIngreso.Rows(0).IsNull("LoteFabricante"), Nothing, dtrDistribucionIngreso.Rows(0).Item("LoteFabricante"))
                LoteProveedor = IIf(dtrDistribucionIngreso.Rows(0).IsNull("LoteProveedor"), Nothing, dtrDistribucionIngreso.Rows(0).Item("LoteProveedor"))
                CantidadPedida = dtrDistribucionIngreso.Rows(0).Item("CantidadPedida")
                CantidadRecibida = IIf(dtrDistribucionIngreso.Rows(0).IsNull("CantidadRecibida"), Nothing, dtrDistribucionIngreso.Rows(0).Item("CantidadRecibida"))
                CantidadAduana = IIf(dtrDistribucionIngreso.Rows(0).IsNull("CantidadAduana"), Nothing, dtrDistribucionIngreso.Rows(0).Item("CantidadAduana"))

            Else

                ' No hay datos en la tabla DistribucionIngreso
                _Err = True
                ' An empty result is reported through the error fields with the four key values in
                ' the message, rather than through an exception.
                _ErrorStr = "Falta información en la entidad DistribucionIngreso para el IDDocumentoIngreso " & IDDocumentoIngreso & " y IDDetalleIngreso " & IDDetalleIngreso.ToString & " y IDDestino " & IDDestino & " y IDBodega " & IDBodega.ToString

            End If

        End If

        ' The DataSet and DataTable are disposed and cleared on every path, including the error
        ' and empty-result paths.
        If Not dtsDistribucionIngreso Is Nothing Then

            dtsDistribucionIngreso.Dispose()
            dtsDistribucionIngreso = Nothing

        End If

        If Not dtrDistribucionIngreso Is Nothing Then

            dtrDistribucionIngreso.Dispose()
            dtrDistribucionIngreso = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Returns the local strCombo without assigning it, so the result is Nothing for every
    ''' Seleccion value.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Dim strCombo As String

        Return strCombo

    End Function

    'Método que regresa una cadena con la cuenta según sea el caso de la Condición
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As LORSANIX.DistribucionIngreso_Class.OpcionCuenta, ByVal cadOuter As String) As String

        Dim strSQL As String

        Select Case OpcionCuenta

            Case OpcionCuenta.CuentaPorLlave

                ' Counts rows with the full key, giving 0 or 1 when the four parts form a unique
                ' key, which lets a caller test for existence before inserting.
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM DistribucionIngreso"
                strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
                strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                strSQL += " AND IDDestino = '" & _Comillas(IDDestino) & "'"
                strSQL += " AND IDBodega = " & IDBodega.ToString

            Case OpcionCuenta.CuentaDocumentoIngreso

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM DistribucionIngreso"
                strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"

            Case OpcionCuenta.CuentaDetalleIngreso

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM DistribucionIngreso"
                strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
                strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

            Case OpcionCuenta.CuentaCantidadPedida

                ' Pending quantity for one line and warehouse is the ordered total minus the
                ' received total. For example, two rows ordered 10 and 5 with 4 received give 11.
                ' With no matching rows, SUM yields NULL, which _CuentaPorCondicion turns into 0.
                strSQL = "SELECT SUM(CantidadPedida) -"
                strSQL += " SUM(" & FtoCampoCantidad("CantidadRecibida") & ") AS nRegistros"
                strSQL += " FROM DistribucionIngreso"
                strSQL += " WHERE IDDocumentoIngreso = '" & _Comillas(IDDocumentoIngreso) & "'"
                strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                strSQL += " AND IDBodega = " & IDBodega.ToString

        End Select

        Return strSQL

    End Function

    'Cuenta las Distribucioness de la entidad DistribucionIngreso basándose en el parámetro enviado
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As LORSANIX.DistribucionIngreso_Class.OpcionCuenta) As Double

        Dim strSQL As String
        Dim dstCuenta As DataSet
        Dim dtrCuenta As DataTable
        Dim DB As Object, cadOuter As String
        ' Starts at 0 so that a failed query also returns 0; callers must check _Err to tell a
        ' failure from a real zero.
        Dim nCuenta As Double = 0

        ' Conexión a la base de datos
        DB = TipoDB("strConnSQL")

        ' Detecta si existe tabla externa (outer)
        cadOuter = CadenaOuter()

        ' Crea cadena
        strSQL += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then

            ' Ejecuta con Comando (con transacciones)
            dstCuenta = DB.SeleccionaDB(strSQL, "DistribucionIngreso", Comando)
        Else

            ' Ejecuta sin Comando (todavia sin transacciones)
            dstCuenta = DB.SeleccionaDB(strSQL, "DistribucionIngreso")
        End If

        ' Si no hubo error al acceder a la base de datos
        If Not DB.err Then

            ' Obtiene la cuenta
            dtrCuenta = dstCuenta.Tables(0)

            If dtrCuenta.Rows.Count > 0 Then

                ' IIf picks Nothing for a NULL result, and assigning Nothing to a Double stores 0.
                nCuenta = IIf(dtrCuenta.Rows(0).IsNull("nRegistros"), Nothing, dtrCuenta.Rows(0).Item("nRegistros"))

            End If

        Else

            ' Actualiza el valor de las variables de error
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr

        End If

        ' Both the DataSet and its table are disposed on every path before returning.
        If Not dstCuenta Is Nothing Then

            dstCuenta.Dispose()
            dstCuenta = Nothing

        End If

        If Not dtrCuenta Is Nothing Then

            dtrCuenta.Dispose()
            dtrCuenta = Nothing

        End If

        Return nCuenta

    End Function

#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Inserts one row from the current properties; all four key properties should be set first.
    ''' </summary>
    Public Sub Agrega()

        _Agrega()

    End Sub

    ''' <summary>
    ''' Deletes the single row identified by all four key properties.
    ''' </summary>
    Public Sub Elimina()

        _Elimina()

    End Sub

    ''' <summary>
    ''' Deletes every row matching the partial key selected by TipoElimina.
    ''' </summary>
    Public Sub Elimina(ByVal TipoElimina As TipoElimina)

        _Elimina(TipoElimina)

    End Sub

    ''' <summary>
    ''' Rewrites all non-key columns of the keyed row from the current properties.
    ''' </summary>
    Public Sub Modifica()

        _Modifica()

    End Sub

    ''' <summary>
    ''' Overwrites or increments one quantity column of the keyed row, as chosen by
    ''' TipoModificacion.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)

        _Modifica(TipoModificacion)

    End Sub

    ''' <summary>
    ''' Returns all rows of the document set in IDDocumentoIngreso, sorted by CampoOrdena and
    ''' TipoOrdena when they pass validation.
    ''' </summary>
    Public Function Selecciona() As DataSet

        Return _Selecciona()

    End Function

    ''' <summary>
    ''' Returns one of the predefined line-level queries chosen by OpcionConsulta.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet

        Return _Selecciona(OpcionConsulta)

    End Function

    ''' <summary>
    ''' Returns the joined row for the full key without loading it into the properties.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet

        Return _SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet

        Return _SeleccionaBusca()

    End Function

    ''' <summary>
    ''' Searches using every non-empty, non-zero property as a filter.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet

        Return _SeleccionaBuscaGeneral()

    End Function

    ''' <summary>
    ''' Loads the properties from the row for the full key; the result is reported only through the
    ''' error fields.
    ''' </summary>
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        ' Passes IDDocumentoIngreso as the field name along with the caller's list control to
        ' _ComboBusqueda.
        _ComboBusqueda("IDDocumentoIngreso", ddlBusqueda)

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        Return _ComboSeleccion(Seleccion)

    End Function
    'Cuenta DistribucionIngreso por condición
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        ' Returns a row count or, for CuentaCantidadPedida, a pending quantity, with 0 on error or
        ' on no data.
        Return _CuentaPorCondicion(OpcionCuenta)

    End Function

#End Region
    ''' <summary>
    ''' Reads the first value of the strProyecto application setting. GetValues returns Nothing when
    ''' the key is absent, so the setting must exist for construction to succeed.
    ''' </summary>
    Public Sub New()
        ' Obtiene el proyecto
        _Proyecto = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
    End Sub


End Class
