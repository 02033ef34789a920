' Stores and reads appointment configuration rows in the ConfiguracionCita table, each identified
' by warehouse, company and reception type. SQL text is built by string concatenation and run
' through the late-bound object returned by TipoDB("strConnSQL"). Callers fill the properties,
' then call Agrega, Modifica, Elimina or one of the Selecciona queries. Every operation copies the
' data object's Err and ErrorStr into the inherited _Err and _ErrorStr, so results must be checked
' right after each call. Once Comando is assigned, every later statement is passed that object as
' well. SeleccionaProceso reloads all properties, including the read-only names, from the row
' matching the current key.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports LORSANIX.Seguridad_Module
Imports LORSANIX.General_Module
Imports LORSANIX.Encriptacion_Module
Public Class ConfiguracionCita_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Holds whatever object the caller assigns through Comando; it is handed unchanged to
    ''' EjecutaDB and SeleccionaDB as their extra argument.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and becomes True the first time Comando is assigned; nothing in this class sets
    ''' it back, so from then on every method passes Comando to the data object.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Together with _IDCompania and _IDTipoRecepcion, forms the three-part key used in the WHERE
    ''' of the delete, the update and the key select.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoRecepcion As Integer
    Private _IDUnidadTiempo As Integer
    ''' <summary>
    ''' Kept as Integer although the public property is String; the property converts in both
    ''' directions, and the same holds for _TiempoCancelacion.
    ''' </summary>
    Private _TiempoTolerancia As Integer
    Private _TiempoCancelacion As Integer
    ''' <summary>
    ''' These seven text values are always written as quoted SQL literals after passing through
    ''' _Texto.
    ''' </summary>
    Private _AsignaAnden As String
    Private _AsociaDoctoIngreso As String
    Private _AsociaDoctoSalida As String
    Private _AsociaEmbarque As String
    Private _IngresoIncumplida As String
    Private _ModificaIncumplida As String
    Private _EliminaIncumplida As String

    ''' <summary>
    ''' The four name fields are filled only by _SeleccionaProceso from the joined name columns;
    ''' they have no setters, so they stay Nothing until a key load finds a row.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoRecepcion As String
    Private _NombreUnidadTiempo As String

    ''' <summary>
    ''' Written as a bare number by insert and update, and read back only by the key select.
    ''' </summary>
    Private _CitasSimultaneas As Integer

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Trans As Object)
            ' Assigning any value, even Nothing, switches the instance to the branch that passes
            ' this object to the data layer.
            Me._Comando = Trans
            Me._EsTransaccion = True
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

    Public Property IDTipoRecepcion() As Integer
        Get
            Return _IDTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoRecepcion = Value
        End Set
    End Property
    Public Property IDUnidadTiempo() As Integer
        Get
            Return _IDUnidadTiempo
        End Get
        Set(ByVal Value As Integer)
            _IDUnidadTiempo = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter converts the text into the Integer field, so "15" is stored as 15, while text
    ''' that is not a number raises a conversion error on assignment; the getter returns the number
    ''' as text.
    ''' </summary>
    Public Property TiempoTolerancia() As String
        Get
            Return _TiempoTolerancia
        End Get
        Set(ByVal Value As String)
            _TiempoTolerancia = Value
        End Set
    End Property
    Public Property TiempoCancelacion() As String
        Get
            Return _TiempoCancelacion
        End Get
        Set(ByVal Value As String)
            _TiempoCancelacion = Value
        End Set
    End Property
    Public Property AsignaAnden() As String
        Get
            Return _AsignaAnden
        End Get
        Set(ByVal Value As String)
            _AsignaAnden = Value
        End Set
    End Property
    Public Property AsociaDoctoIngreso() As String
        Get
            Return _AsociaDoctoIngreso
        End Get
        Set(ByVal Value As String)
            _AsociaDoctoIngreso = Value
        End Set
    End Property
    Public Property AsociaDoctoSalida() As String
        Get
            Return _AsociaDoctoSalida
        End Get
        Set(ByVal Value As String)
            _AsociaDoctoSalida = Value
        End Set
    End Property
    Public Property AsociaEmbarque() As String
        Get
            Return _AsociaEmbarque
        End Get
        Set(ByVal Value As String)
            _AsociaEmbarque = Value
        End Set
    End Property
    Public Property IngresoIncumplida() As String
        Get
            Return _IngresoIncumplida
        End Get
        Set(ByVal Value As String)
            _IngresoIncumplida = Value
        End Set
    End Property
    Public Property ModificaIncumplida() As String
        Get
            Return _ModificaIncumplida
        End Get
        Set(ByVal Value As String)
            _ModificaIncumplida = Value
        End Set
    End Property
    Public Property EliminaIncumplida() As String
        Get
            Return _EliminaIncumplida
        End Get
        Set(ByVal Value As String)
            _EliminaIncumplida = Value
        End Set
    End Property

    Public Property CitasSimultaneas() As Integer
        Get
            Return _CitasSimultaneas
        End Get
        Set(ByVal Value As Integer)
            _CitasSimultaneas = Value
        End Set
    End Property
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreTipoRecepcion() As String
        Get
            Return _NombreTipoRecepcion
        End Get
    End Property
    Public ReadOnly Property NombreUnidadTiempo() As String
        Get
            Return _NombreUnidadTiempo
        End Get
    End Property

    ''' <summary>
    ''' Positions 0 to 5 follow the same order as the names passed in ComboBusqueda, and
    ''' _ComboSeleccion maps each position back to that name.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoRecepcion
        TipoRecepcion
        IDUnidadTiempo
        UnidadTiempo
    End Enum

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal; O'Neil becomes
    ''' O''Neil, which the database reads back as O'Neil.
    ''' </summary>
    Private Function _Texto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Lets the caller's sort text into ORDER BY only when CampoOrdena is one or more
    ''' comma-separated identifiers, each optionally dotted, and TipoOrdena is ASC or DESC in any
    ''' case. "CC.IDBodega, B.Nombre" with "desc" passes. "B.Nombre DESC" as CampoOrdena fails
    ''' because of the space, as does any bracket, quote or semicolon. Appending "" turns Nothing
    ''' into an empty string, which also fails the match.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim Identificador As String = "[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)*"
        Dim Campo As String = Me.CampoOrdena & ""
        Dim Tipo As String = Me.TipoOrdena & ""
        Return Regex.IsMatch(Campo, "^\s*" & Identificador & "(\s*,\s*" & Identificador & ")*\s*$") _
            AndAlso Regex.IsMatch(Tipo, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Inserts one row from the current properties, with values in the same order as the column
    ''' list. Numbers are written bare and text values inside quotes after _Texto. No lookup for an
    ''' existing key is made first.
    ''' </summary>
    Private Sub _Agrega()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        StrSQL = "INSERT INTO ConfiguracionCita (IDBodega,IDCompania,IDTipoRecepcion,"
        StrSQL += " IDUnidadTiempo,TiempoTolerancia,TiempoCancelacion,AsignaAnden,"
        StrSQL += " AsociaDoctoIngreso,AsociaDoctoSalida,AsociaEmbarque,"
        StrSQL += " IngresoIncumplida,ModificaIncumplida,EliminaIncumplida,CitasSimultaneas)"
        StrSQL += " VALUES ("
        StrSQL += IDBodega.ToString & ","
        StrSQL += IDCompania.ToString & ","
        StrSQL += IDTipoRecepcion.ToString & ","
        StrSQL += IDUnidadTiempo.ToString & ","
        ' TiempoTolerancia and TiempoCancelacion are the text form of Integer fields, so they
        ' always render as digits, with a leading minus for negatives.
        StrSQL += TiempoTolerancia.ToString & ","
        StrSQL += TiempoCancelacion.ToString & ",'"
        StrSQL += _Texto(AsignaAnden) & "','"
        StrSQL += _Texto(AsociaDoctoIngreso) & "','"
        StrSQL += _Texto(AsociaDoctoSalida) & "','"
        StrSQL += _Texto(AsociaEmbarque) & "','"
        StrSQL += _Texto(IngresoIncumplida) & "','"
        StrSQL += _Texto(ModificaIncumplida) & "','"
        StrSQL += _Texto(EliminaIncumplida) & "',"
        StrSQL += CitasSimultaneas.ToString & ")"
        ' The transaction flag picks the two-argument call; otherwise the statement runs on its
        ' own.
        If Me._EsTransaccion Then
            DB.EjecutaDB(StrSQL, Me.Comando)
        Else
            DB.EjecutaDB(StrSQL)
        End If
        ' Overwrites any earlier error state on every call, so a success here clears an error left
        ' by a previous operation.
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the row matching all three key values; a zero in any key field is matched as a
    ''' literal 0, not treated as a wildcard.
    ''' </summary>
    Private Sub _Elimina()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        StrSQL = "DELETE FROM ConfiguracionCita"
        StrSQL += " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSQL += " AND IDCompania = " & Me.IDCompania.ToString
        StrSQL += " AND IDTipoRecepcion = " & Me.IDTipoRecepcion.ToString

        If Me._EsTransaccion Then
            DB.EjecutaDB(StrSQL, Me.Comando)
        Else
            DB.EjecutaDB(StrSQL)
        End If
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Updates every non-key column of the row identified by the three key fields. The key columns
    ''' are never changed here, so moving a configuration to another key takes Elimina followed by
    ''' Agrega.
    ''' </summary>
    Private Sub _Modifica()

        Dim DB As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        StrSQL = "UPDATE ConfiguracionCita SET "
        StrSQL += " IDUnidadTiempo = " & Me.IDUnidadTiempo.ToString & ","
        StrSQL += " TiempoTolerancia = " & Me.TiempoTolerancia.ToString & ","
        StrSQL += " TiempoCancelacion = " & Me.TiempoCancelacion.ToString & ","
        StrSQL += " AsignaAnden = '" & _Texto(Me.AsignaAnden) & "',"
        StrSQL += " AsociaDoctoIngreso = '" & _Texto(Me.AsociaDoctoIngreso) & "',"
        StrSQL += " AsociaDoctoSalida = '" & _Texto(Me.AsociaDoctoSalida) & "',"
        StrSQL += " AsociaEmbarque = '" & _Texto(Me.AsociaEmbarque) & "',"
        StrSQL += " IngresoIncumplida = '" & _Texto(Me.IngresoIncumplida) & "',"
        StrSQL += " ModificaIncumplida = '" & _Texto(Me.ModificaIncumplida) & "',"
        StrSQL += " CitasSimultaneas = " & CitasSimultaneas.ToString & ","
        StrSQL += " EliminaIncumplida = '" & _Texto(Me.EliminaIncumplida) & "'"
        StrSQL += " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSQL += " AND IDCompania = " & Me.IDCompania.ToString
        StrSQL += " AND IDTipoRecepcion = " & Me.IDTipoRecepcion.ToString

        If Me._EsTransaccion Then
            DB.EjecutaDB(StrSQL, Me.Comando)
        Else
            DB.EjecutaDB(StrSQL)
        End If
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists configurations with their joined names, limited to one company when IDCompania is
    ''' nonzero; 0 means no company filter. The inner joins leave out any row without a matching
    ''' BodegaCompania, TipoRecepcion or UnidadTiempo row. CitasSimultaneas is not among the
    ''' selected columns.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim DB As Object = TipoDB("strConnSQL")
        Dim StrSQL As String
        Dim DRegistros As DataSet

        StrSQL = "SELECT CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        StrSQL += " CC.IDUnidadTiempo, UT.Nombre AS NombreUnidadTiempo, CC.TiempoTolerancia, CC.TiempoCancelacion, CC.AsignaAnden, CC.AsociaDoctoIngreso, "
        StrSQL += " CC.AsociaDoctoSalida, CC.AsociaEmbarque, CC.IngresoIncumplida, CC.ModificaIncumplida, CC.EliminaIncumplida"
        StrSQL += " FROM ConfiguracionCita AS CC INNER JOIN"
        StrSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        StrSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        StrSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        StrSQL += " TipoRecepcion AS TR ON CC.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        StrSQL += " UnidadTiempo AS UT ON CC.IDUnidadTiempo = UT.IDUnidadTiempo"
        ' The always-true condition lets each optional filter be appended uniformly with AND.
        StrSQL += " WHERE 1 = 1"
        If Me.IDCompania <> 0 Then
            StrSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        End If


        ' Or and OrElse share precedence and group left to right, so both Nothing checks run and
        ' _OrdenValido is called only when neither is true. With =, a string equals Nothing also
        ' when it is empty. Any of these cases falls back to key order.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            StrSQL += " ORDER BY CC.IDBodega,CC.IDCompania,CC.IDTipoRecepcion"
        Else
            ' Reached only after _OrdenValido has accepted both values.
            StrSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        If Me._EsTransaccion Then
            ' The returned DataSet names its table ConfiguracionCita in every branch.
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita", Me.Comando)
        Else
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita")
        End If
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

        Return DRegistros

    End Function

    ''' <summary>
    ''' Returns the configuration for the exact three-part key and is the only query that also reads
    ''' CitasSimultaneas, which _SeleccionaProceso needs. Zero key values are matched literally, not
    ''' skipped.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim DB As Object = TipoDB("strConnSQL")
        Dim StrSQL As String
        Dim DRegistros As DataSet

        StrSQL = "Select CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        StrSQL += " CC.IDUnidadTiempo, UT.Nombre AS NombreUnidadTiempo, CC.TiempoTolerancia, CC.TiempoCancelacion, CC.AsignaAnden, CC.AsociaDoctoIngreso, "
        StrSQL += " CC.AsociaDoctoSalida, CC.AsociaEmbarque, CC.IngresoIncumplida, CC.ModificaIncumplida, CC.EliminaIncumplida, CC.CitasSimultaneas"
        StrSQL += " FROM ConfiguracionCita AS CC INNER JOIN"
        StrSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        StrSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        StrSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        StrSQL += " TipoRecepcion AS TR ON CC.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        StrSQL += " UnidadTiempo AS UT ON CC.IDUnidadTiempo = UT.IDUnidadTiempo"
        StrSQL += " WHERE CC.IDBodega = " & Me.IDBodega.ToString
        StrSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        StrSQL += " AND CC.IDTipoRecepcion = " & Me.IDTipoRecepcion.ToString
        If Me._EsTransaccion Then
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita", Me.Comando)
        Else
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita")
        End If
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

        Return DRegistros

    End Function

    ''' <summary>
    ''' Works like _Selecciona plus at most one extra filter chosen by CampoBusca; an empty or
    ''' unlisted CampoBusca adds no filter and returns the same rows as _Selecciona.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim DB As Object = TipoDB("strConnSQL")
        Dim StrSQL As String
        Dim DRegistros As DataSet

        StrSQL = "SELECT CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        StrSQL += " CC.IDUnidadTiempo, UT.Nombre AS NombreUnidadTiempo, CC.TiempoTolerancia, CC.TiempoCancelacion, CC.AsignaAnden, CC.AsociaDoctoIngreso, "
        StrSQL += " CC.AsociaDoctoSalida, CC.AsociaEmbarque, CC.IngresoIncumplida, CC.ModificaIncumplida, CC.EliminaIncumplida"
        StrSQL += " FROM ConfiguracionCita AS CC INNER JOIN"
        StrSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        StrSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        StrSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        StrSQL += " TipoRecepcion AS TR ON CC.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        StrSQL += " UnidadTiempo AS UT ON CC.IDUnidadTiempo = UT.IDUnidadTiempo"
        StrSQL += " WHERE 1 = 1"
        If Me.IDCompania <> 0 Then
            StrSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        End If

        Select Case Me.CampoBusca
            Case "IDBodega"
                ' Val reads the leading number of ValorBusca, so "12abc" gives 12 and "abc" gives
                ' 0, and the literal is always numeric.
                StrSQL += " AND CC.IDBodega = " & Val(Me.ValorBusca).ToString
            Case "Bodega"
                ' Prefix match: ValorBusca "Cen" produces LIKE 'Cen%'. Any % or _ in the value
                ' keep their LIKE meaning, since _Texto only handles quotes.
                StrSQL += " AND B.Nombre LIKE '" & _Texto(Me.ValorBusca) & "%'"
            ' IDCompania and Compania are accepted here although they appear neither in
            ' TipoBusqueda nor in the ComboBusqueda list; together with the IDCompania property
            ' filter above, both conditions apply.
            Case "IDCompania"
                StrSQL += " AND CC.IDCompania = " & Val(Me.ValorBusca).ToString
            Case "Compania"
                StrSQL += " AND C.Nombre LIKE '" & _Texto(Me.ValorBusca) & "%'"
            Case "IDTipoRecepcion"
                StrSQL += " AND CC.IDTipoRecepcion = " & Val(Me.ValorBusca).ToString
            Case "TipoRecepcion"
                StrSQL += " AND TR.Nombre LIKE '" & _Texto(Me.ValorBusca) & "%'"
            Case "IDUnidadTiempo"
                StrSQL += " AND CC.IDUnidadTiempo = " & Val(Me.ValorBusca).ToString
            Case "UnidadTiempo"
                StrSQL += " AND UT.Nombre LIKE '" & _Texto(Me.ValorBusca) & "%'"
        End Select

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            StrSQL += " ORDER BY CC.IDBodega,CC.IDCompania,CC.IDTipoRecepcion"
        Else
            StrSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        If Me._EsTransaccion Then
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita", Me.Comando)
        Else
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita")
        End If
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

        Return DRegistros

    End Function
    ''' <summary>
    ''' Loads this instance from _SeleccionaLlave. After a query error nothing is changed. With no
    ''' matching row it sets _Err and a message naming the three key values. Otherwise every
    ''' property, including the four read-only names, is overwritten from the first row.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim DRegistros As DataSet = _SeleccionaLlave()
        Dim Tabla As DataTable = Nothing

        If Not Me._Err Then

            Tabla = DRegistros.Tables.Item(0)

            If Tabla.Rows.Count > 0 Then
                ' Each column arrives as Object and is converted implicitly to the property type;
                ' TiempoTolerancia and TiempoCancelacion pass through their String setters back
                ' into Integer fields.
                Me.IDBodega = Tabla.Rows(0).Item("IDBodega")
                Me._NombreBodega = Tabla.Rows(0).Item("NombreBodega")
                Me.IDCompania = Tabla.Rows(0).Item("IDCompania")
                Me._NombreCompania = Tabla.Rows(0).Item("NombreCompania")
                Me.IDTipoRecepcion = Tabla.Rows(0).Item("IDTipoRecepcion")
                Me._NombreTipoRecepcion = Tabla.Rows(0).Item("NombreTipoRecepcion")
                Me.IDUnidadTiempo = Tabla.Rows(0).Item("IDUnidadTiempo")
                Me._NombreUnidadTiempo = Tabla.Rows(0).Item("NombreUnidadTiempo")
                Me.TiempoTolerancia = Tabla.Rows(0).Item("TiempoTolerancia")
                Me.TiempoCancelacion = Tabla.Rows(0).Item("TiempoCancelacion")
                Me.AsignaAnden = Tabla.Rows(0).Item("AsignaAnden")
                Me.AsociaDoctoIngreso = Tabla.Rows(0).Item("AsociaDoctoIngreso")
                Me.AsociaDoctoSalida = Tabla.Rows(0).Item("AsociaDoctoSalida")
                Me.AsociaEmbarque = Tabla.Rows(0).Item("AsociaEmbarque")
                Me.IngresoIncumplida = Tabla.Rows(0).Item("IngresoIncumplida")
                Me.ModificaIncumplida = Tabla.Rows(0).Item("ModificaIncumplida")
                Me.EliminaIncumplida = Tabla.Rows(0).Item("EliminaIncumplida")
                Me.CitasSimultaneas = Tabla.Rows(0).Item("CitasSimultaneas")
            Else
                Me._Err = True
                ' For key 3, 1, 2 the message ends in "3,1,2".
                Me._ErrorStr = "Falta información en la entidad ConfiguracionCita para el IDBodega,IDCompania,IDTipoRecepcion "
                Me._ErrorStr &= Me.IDBodega.ToString & "," & Me.IDCompania.ToString & "," & Me.IDTipoRecepcion.ToString
            End If
        End If

        ' The values have already been copied into fields, so the DataSet and its table are
        ' released here on every path, including the error and empty cases.
        If Not DRegistros Is Nothing Then
            DRegistros.Dispose()
            DRegistros = Nothing
        End If

        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Like _Selecciona, but also filters by warehouse; each filter is added only when its ID is
    ''' nonzero, so with both at 0 every joined row is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim DB As Object = TipoDB("strConnSQL")
        Dim StrSQL As String
        Dim DRegistros As DataSet

        StrSQL = "SELECT CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        StrSQL += " CC.IDUnidadTiempo, UT.Nombre AS NombreUnidadTiempo, CC.TiempoTolerancia, CC.TiempoCancelacion, CC.AsignaAnden, CC.AsociaDoctoIngreso, "
        StrSQL += " CC.AsociaDoctoSalida, CC.AsociaEmbarque, CC.IngresoIncumplida, CC.ModificaIncumplida, CC.EliminaIncumplida"
        StrSQL += " FROM ConfiguracionCita AS CC INNER JOIN"
        StrSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        StrSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        StrSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        StrSQL += " TipoRecepcion AS TR ON CC.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        StrSQL += " UnidadTiempo AS UT ON CC.IDUnidadTiempo = UT.IDUnidadTiempo"
        StrSQL += " WHERE 1 = 1"
        If Me.IDBodega <> 0 Then
            StrSQL += " AND CC.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            StrSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        End If

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            StrSQL += " ORDER BY CC.IDBodega,CC.IDCompania,CC.IDTipoRecepcion"
        Else
            StrSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        If Me._EsTransaccion Then
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita", Me.Comando)
        Else
            DRegistros = DB.SeleccionaDB(StrSQL, "ConfiguracionCita")
        End If
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr

        Return DRegistros

    End Function

    ''' <summary>
    ''' Maps a TipoBusqueda value to the CampoBusca name that _SeleccionaBusca understands; any
    ''' number outside 0 to 5 returns Nothing, which adds no search filter there.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Dim Cadena As String = Nothing

        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Cadena = "IDBodega"
            Case TipoBusqueda.Bodega
                Cadena = "Bodega"
            Case TipoBusqueda.IDTipoRecepcion
                Cadena = "IDTipoRecepcion"
            Case TipoBusqueda.TipoRecepcion
                Cadena = "TipoRecepcion"
            Case TipoBusqueda.IDUnidadTiempo
                Cadena = "IDUnidadTiempo"
            Case TipoBusqueda.UnidadTiempo
                Cadena = "UnidadTiempo"
        End Select
        Return Cadena

    End Function

    ''' <summary>
    ''' The public members delegate straight to the private ones with no extra checks, so every rule
    ''' above applies unchanged to callers.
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

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the six search names as one comma-separated string in TipoBusqueda order; ddlBusqueda
    ''' is taken ByRef and forwarded as is.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDTipoRecepcion,TipoRecepcion,IDUnidadTiempo,UnidadTiempo", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Seleccion is an Integer, so callers can pass either a TipoBusqueda position or any other
    ''' number, which yields Nothing.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
