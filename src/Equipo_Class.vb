' Maps one row of the Equipo table, joined with its type, state and assigned user, onto this
' object, and builds literal SQL text to insert, update, delete, read and search those rows. Each
' method that runs SQL gets a late-bound object from TipoDB("strConnSQL"), hands it the statement,
' and copies its Err and ErrorStr into _Err and _ErrorStr, which callers read through Err after
' the call. Once Comando is assigned, the insert, update, delete and select methods pass it along
' with every statement. Valida, Aparta and Libera chain these steps: a lookup by key, economic
' number or serial number loads the properties, the state and user are checked, and the whole row
' is written back through _Modifica. The public wrappers in the compatibility region only delegate
' to the private methods.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data

Public Class Equipo_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Starts outside command mode, so statements go through the one-argument EjecutaDB and
    ''' SeleccionaDB calls until Comando is assigned.
    ''' </summary>
    Public Sub New()
        _EsTransaccion = False
    End Sub
#Region " Listado general de propiedades, resource strings y enumeradores "

    Private _Comando As Object
    ''' <summary>
    ''' Set to True by the Comando setter and never set back to False in this class, so once a
    ''' command is given the object keeps passing it on.
    ''' </summary>
    Private _EsTransaccion As Boolean

    ''' <summary>
    ''' Member names are matched as text against CampoBusca in _SeleccionaBusca and are the entries
    ''' ComboBusqueda lists.
    ''' </summary>
    Private Enum TipoBusqueda
        IDEquipo
        Nombre
        IDTipoEquipo
        TipoEquipo
        IDEstadoEquipo
        EstadoEquipo
    End Enum

#End Region

#Region " Propiedades de la entidad "

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment, Nothing included, switches the insert, update, delete and select
            ' methods to the overloads that take Comando; _Maximo is not affected.
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Key used by _Elimina, _Modifica and _SeleccionaLlave, and written as given by _Agrega;
    ''' nothing in this class generates it, though Maximo reports the highest stored value.
    ''' </summary>
    Private _IDEquipo As Integer
    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property

    Private _IDTipoEquipo As Integer
    Public Property IDTipoEquipo() As Integer
        Get
            Return _IDTipoEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDTipoEquipo = Value
        End Set
    End Property

    Private _IDEstadoEquipo As Integer
    Public Property IDEstadoEquipo() As Integer
        Get
            Return _IDEstadoEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoEquipo = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty string compares equal to Nothing in VB, so _Agrega and _Modifica store both as NULL
    ''' and _SeleccionaBuscaGeneral drops the filter for either.
    ''' </summary>
    Private _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Private _Garantia As String
    Public Property Garantia() As String
        Get
            Return _Garantia
        End Get
        Set(ByVal Value As String)
            _Garantia = Value
        End Set
    End Property

    ''' <summary>
    ''' A Date left unset equals Nothing, that is Date.MinValue (1 January 0001); insert and update
    ''' write it as NULL, and the loaders turn NULL back into that same value.
    ''' </summary>
    Private _FechaVenceGarantia As Date
    Public Property FechaVenceGarantia() As Date
        Get
            Return _FechaVenceGarantia
        End Get
        Set(ByVal Value As Date)
            _FechaVenceGarantia = Value
        End Set
    End Property

    Private _FechaServicioAnterior As Date
    Public Property FechaServicioAnterior() As Date
        Get
            Return _FechaServicioAnterior
        End Get
        Set(ByVal Value As Date)
            _FechaServicioAnterior = Value
        End Set
    End Property

    Private _FechaServicioSiguiente As Date
    Public Property FechaServicioSiguiente() As Date
        Get
            Return _FechaServicioSiguiente
        End Get
        Set(ByVal Value As Date)
            _FechaServicioSiguiente = Value
        End Set
    End Property

    Private _NumeroSerie As String
    Public Property NumeroSerie() As String
        Get
            Return _NumeroSerie
        End Get
        Set(ByVal Value As String)
            _NumeroSerie = Value
        End Set
    End Property

    Private _NumeroEconomico As String
    Public Property NumeroEconomico() As String
        Get
            Return _NumeroEconomico
        End Get
        Set(ByVal Value As String)
            _NumeroEconomico = Value
        End Set
    End Property

    ''' <summary>
    ''' The Integer fields are always written as numbers, so an unset value is stored as 0, never as
    ''' NULL.
    ''' </summary>
    Private _NumeroContenedores As Integer
    Public Property NumeroContenedores() As Integer
        Get
            Return _NumeroContenedores
        End Get
        Set(ByVal Value As Integer)
            _NumeroContenedores = Value
        End Set
    End Property

    ''' <summary>
    ''' The read-only names below come only from the joined columns, are set only by
    ''' _SeleccionaProceso and _SeleccionaProcesoGeneral, and are ignored by insert and update.
    ''' </summary>
    Private _NombreTipoEquipo As String
    Public ReadOnly Property NombreTipoEquipo() As String
        Get
            Return _NombreTipoEquipo
        End Get
    End Property

    Private _NombreEstadoEquipo As String
    Public ReadOnly Property NombreEstadoEquipo() As String
        Get
            Return _NombreEstadoEquipo
        End Get
    End Property

    Private _NombreUsuario As String
    Public ReadOnly Property NombreUsuario() As String
        Get
            Return _NombreUsuario
        End Get
    End Property

    Private _ApellidoPaterno As String
    Public ReadOnly Property ApellidoPaterno() As String
        Get
            Return _ApellidoPaterno
        End Get
    End Property

    Private _ApellidoMaterno As String
    Public ReadOnly Property ApellidoMaterno() As String
        Get
            Return _ApellidoMaterno
        End Get
    End Property

#End Region

#Region " Métodos de la Clase "

    ' /// <summary>
    ' ///  Duplica las comillas simples de un valor de texto para la sentencia SQL.
    ' /// </summary>
    Private Shared Function Comillas(ByVal Valor As String) As String
        ' Example: it's becomes it''s, so the value stays one quoted SQL literal; callers add the
        ' surrounding quotes themselves.
        Return Replace(Valor, "'", "''")
    End Function

    ' /// <summary>
    ' ///  Convierte un valor de búsqueda en un número para la sentencia SQL.
    ' /// </summary>
    Private Shared Function Numero(ByVal Valor As String) As String
        ' Val reads only the leading number: "12abc" gives 12, "abc" gives 0. Invariant formatting
        ' keeps a decimal point, so 3.5 is emitted as 3.5 and not 3,5.
        Return Val(Valor).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ' /// <summary>
    ' ///  Arma la cláusula ORDER BY con el campo y el tipo de ordenamiento indicados.
    ' /// </summary>
    Private Function Ordenamiento() As String
        ' Or evaluates both sides, and an empty string also equals Nothing, so a missing field or
        ' direction falls back to ordering by key.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY E.IDEquipo"
        End If

        Dim strCampo As String = CStr(CampoOrdena)
        Dim strTipo As String = CStr(TipoOrdena).Trim()

        ' Only ASC or DESC, in any letter case and after trimming, is accepted; " desc " passes
        ' and is emitted trimmed, while "up" falls back to the key order.
        If Not (String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return " ORDER BY E.IDEquipo"
        End If

        ' The field text may hold only letters, digits, underscore, dot, square brackets, comma
        ' and space; "E.Nombre, E.IDEquipo" passes, while any other character such as ; or '
        ' returns the default order.
        For Each c As Char In strCampo
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c OrElse c = "["c OrElse c = "]"c OrElse c = ","c OrElse c = " "c) Then
                Return " ORDER BY E.IDEquipo"
            End If
        Next

        ' Example: CampoOrdena "E.Nombre" with TipoOrdena " desc " gives " ORDER BY E.Nombre
        ' desc".
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function

    ' /// <summary>
    ' ///  Agrega un objeto de la clase Equipo.
    ' /// </summary>
    Private Sub _Agrega()
        Dim cDB As Object
        Dim strSentencia As String

        ' The returned object is late bound, so EjecutaDB, Err and ErrorStr are resolved by name
        ' at run time.
        cDB = TipoDB("strConnSQL")

        ' The twelve columns listed here must stay in the same order as the twelve values appended
        ' below.
        strSentencia = "INSERT INTO Equipo (IDEquipo,IDTipoEquipo,IDEstadoEquipo,IDUsuario,"

        strSentencia = strSentencia & " Nombre,Garantia,FechaVenceGarantia,FechaServicioAnterior,"

        strSentencia = strSentencia & " FechaServicioSiguiente,NumeroSerie,NumeroEconomico,NumeroContenedores)"

        strSentencia = strSentencia & " VALUES ("
        strSentencia = strSentencia & Me.IDEquipo.ToString() & ","
        strSentencia = strSentencia & Me.IDTipoEquipo.ToString() & ","
        strSentencia = strSentencia & Me.IDEstadoEquipo.ToString() & ","
        ' IIf evaluates both branches before choosing, so Comillas and FormateaFecha run even when
        ' NULL is picked; Nombre "" yields NULL, Nombre "it's" yields 'it''s'.
        strSentencia = strSentencia & IIf(Me.IDUsuario = Nothing, "NULL", "'" & Comillas(Me.IDUsuario) & "'") & ","
        strSentencia = strSentencia & IIf(Me.Nombre = Nothing, "NULL", "'" & Comillas(Me.Nombre) & "'") & ","
        strSentencia = strSentencia & IIf(Me.Garantia = Nothing, "NULL", "'" & Comillas(Me.Garantia) & "'") & ","
        strSentencia = strSentencia & IIf(Me.FechaVenceGarantia = Nothing, "NULL", FormateaFecha(Me.FechaVenceGarantia)) & ","
        strSentencia = strSentencia & IIf(Me.FechaServicioAnterior = Nothing, "NULL", FormateaFecha(Me.FechaServicioAnterior)) & ","
        strSentencia = strSentencia & IIf(Me.FechaServicioSiguiente = Nothing, "NULL", FormateaFecha(Me.FechaServicioSiguiente)) & ","
        strSentencia = strSentencia & IIf(Me.NumeroSerie = Nothing, "NULL", "'" & Comillas(Me.NumeroSerie) & "'") & ","
        strSentencia = strSentencia & IIf(Me.NumeroEconomico = Nothing, "NULL", "'" & Comillas(Me.NumeroEconomico) & "'") & ","
        strSentencia = strSentencia & Me.NumeroContenedores.ToString & ")"

        ' With a command set, the statement is passed together with Comando; otherwise it runs on
        ' its own.
        If _EsTransaccion Then
            cDB.EjecutaDB(strSentencia, Comando)
        Else
            cDB.EjecutaDB(strSentencia)
        End If

        ' The outcome is only recorded, not raised, so callers must read Err and ErrorStr after
        ' Agrega.
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

    End Sub

    ' /// <summary>
    ' ///  Elimina un objeto de la clase Equipo.
    ' /// </summary>
    Private Sub _Elimina()
        Dim cDB As Object
        Dim strSentencia As String


        cDB = TipoDB("strConnSQL")


        strSentencia = "DELETE FROM Equipo"
        ' Deletes by key alone; no other property is used.
        strSentencia = strSentencia & " WHERE IDEquipo = " & Me.IDEquipo.ToString

        If _EsTransaccion Then
            cDB.EjecutaDB(strSentencia, Comando)
        Else
            cDB.EjecutaDB(strSentencia)
        End If

        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

    End Sub

    ' /// <summary>
    ' ///  Modifica  un objeto de la clase Equipo.
    ' /// </summary>
    Private Sub _Modifica()
        Dim cDB As Object
        Dim strSentencia As String


        cDB = TipoDB("strConnSQL")


        ' Every column except the key is overwritten from the current properties, so fields that
        ' were never loaded are saved as NULL or 0; load the row with SeleccionaProceso or Valida
        ' before changing it.
        strSentencia = "UPDATE Equipo SET "
        strSentencia = strSentencia & " IDTipoEquipo = " & Me.IDTipoEquipo.ToString & ","
        strSentencia = strSentencia & " IDEstadoEquipo = " & Me.IDEstadoEquipo.ToString & ","
        strSentencia = strSentencia & " IDUsuario = " & IIf(Me.IDUsuario = Nothing, "NULL", "'" & Comillas(Me.IDUsuario) & "'") & ","
        strSentencia = strSentencia & " Nombre = " & IIf(Me.Nombre = Nothing, "NULL", "'" & Comillas(Me.Nombre) & "'") & ","
        strSentencia = strSentencia & " Garantia = " & IIf(Me.Garantia = Nothing, "NULL", "'" & Comillas(Me.Garantia) & "'") & ","
        strSentencia = strSentencia & " FechaVenceGarantia = " & IIf(Me.FechaVenceGarantia = Nothing, "NULL", FormateaFecha(Me.FechaVenceGarantia)) & ","
        strSentencia = strSentencia & " FechaServicioAnterior = " & IIf(Me.FechaServicioAnterior = Nothing, "NULL", FormateaFecha(Me.FechaServicioAnterior)) & ","
        strSentencia = strSentencia & " FechaServicioSiguiente = " & IIf(Me.FechaServicioSiguiente = Nothing, "NULL", FormateaFecha(Me.FechaServicioSiguiente)) & ","
        strSentencia = strSentencia & " NumeroSerie = " & IIf(Me.NumeroSerie = Nothing, "NULL", "'" & Comillas(Me.NumeroSerie) & "'") & ","
        strSentencia = strSentencia & " NumeroEconomico = " & IIf(Me.NumeroEconomico = Nothing, "NULL", "'" & Comillas(Me.NumeroEconomico) & "'") & ","
        strSentencia = strSentencia & " NumeroContenedores = " & Me.NumeroContenedores.ToString
        ' IDEquipo only picks the row; this statement never changes it.
        strSentencia = strSentencia & " WHERE IDEquipo = " & Me.IDEquipo.ToString

        If _EsTransaccion Then
            cDB.EjecutaDB(strSentencia, Comando)
        Else
            cDB.EjecutaDB(strSentencia)
        End If

        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

    End Sub

    ' /// <summary>
    ' ///  Selecciona  todos los objeto de la clase Equipo.
    ' /// </summary>
    Private Function _Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Dim cDB As Object
        Dim strSentencia As String
        Dim dsDatos As DataSet

        CadenaOuter()

        cDB = TipoDB("strConnSQL")

        strSentencia = "SELECT E.IDEquipo"
        ' With bAlias the key column comes back named Identificador instead of IDEquipo, so
        ' readers of the DataSet must use that name.
        If bAlias Then
            strSentencia += " AS Identificador"
        End If

        strSentencia = strSentencia & " , E.IDTipoEquipo, TE.Nombre AS NombreTipoEquipo, E.IDEstadoEquipo, EE.Nombre AS NombreEstadoEquipo, E.IDUsuario, U.Nombre AS NombreUsuario, "
        strSentencia = strSentencia & " U.ApellidoPaterno, U.ApellidoMaterno, E.Nombre, E.Garantia, E.FechaVenceGarantia, E.FechaServicioAnterior, E.FechaServicioSiguiente, E.NumeroSerie, "
        strSentencia = strSentencia & " E.NumeroEconomico, E.NumeroContenedores"
        ' The inner joins leave out equipment whose type or state has no match; the left join
        ' keeps unassigned equipment with NULL user columns.
        strSentencia = strSentencia & " FROM Equipo AS E INNER JOIN"
        strSentencia = strSentencia & " TipoEquipo AS TE ON E.IDTipoEquipo = TE.IDTipoEquipo INNER JOIN"
        strSentencia = strSentencia & " EstadoEquipo AS EE ON E.IDEstadoEquipo = EE.IDEstadoEquipo LEFT OUTER JOIN"
        strSentencia = strSentencia & " Usuario AS U ON E.IDUsuario = U.IDUsuario"
        ' Rows with IDEquipo 0 or below are left out; the order then comes from Ordenamiento.
        strSentencia = strSentencia & " WHERE IDEquipo > 0"

        strSentencia = strSentencia & Ordenamiento()


        If _EsTransaccion Then
            ' Both overloads name the result table Equipo.
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo", Comando)
        Else
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo")
        End If

        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

        Return dsDatos

    End Function

    ' /// <summary>
    ' ///  Selecciona un objeto de la clase Equipo por Llave Primaria.
    ' /// </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim cDB As Object
        Dim strSentencia As String
        Dim dsDatos As DataSet

        CadenaOuter()

        cDB = TipoDB("strConnSQL")

        strSentencia = "SELECT E.IDEquipo, E.IDTipoEquipo, TE.Nombre AS NombreTipoEquipo, E.IDEstadoEquipo, EE.Nombre AS NombreEstadoEquipo, E.IDUsuario, U.Nombre AS NombreUsuario, "
        strSentencia = strSentencia & " U.ApellidoPaterno, U.ApellidoMaterno, E.Nombre, E.Garantia, E.FechaVenceGarantia, E.FechaServicioAnterior, E.FechaServicioSiguiente, E.NumeroSerie, "
        strSentencia = strSentencia & " E.NumeroEconomico, E.NumeroContenedores"
        strSentencia = strSentencia & " FROM Equipo AS E INNER JOIN"
        strSentencia = strSentencia & " TipoEquipo AS TE ON E.IDTipoEquipo = TE.IDTipoEquipo INNER JOIN"
        strSentencia = strSentencia & " EstadoEquipo AS EE ON E.IDEstadoEquipo = EE.IDEstadoEquipo LEFT OUTER JOIN"
        strSentencia = strSentencia & " Usuario AS U ON E.IDUsuario = U.IDUsuario"
        ' No ORDER BY is added; the key filter returns at most one row when IDEquipo is unique.
        strSentencia = strSentencia & " WHERE E.IDEquipo = " & Me.IDEquipo.ToString

        If _EsTransaccion Then
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo", Comando)
        Else
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo")
        End If

        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

        Return dsDatos

    End Function

    ' /// <summary>
    ' ///  Selecciona  todos los objeto de la clase Equipo por campos de búsqueda.
    ' /// </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim cDB As Object
        Dim strSentencia As String
        Dim dsDatos As DataSet

        CadenaOuter()

        cDB = TipoDB("strConnSQL")

        strSentencia = "SELECT E.IDEquipo, E.IDTipoEquipo, TE.Nombre AS NombreTipoEquipo, E.IDEstadoEquipo, EE.Nombre AS NombreEstadoEquipo, E.IDUsuario, U.Nombre AS NombreUsuario, "
        strSentencia = strSentencia & " U.ApellidoPaterno, U.ApellidoMaterno, E.Nombre, E.Garantia, E.FechaVenceGarantia, E.FechaServicioAnterior, E.FechaServicioSiguiente, E.NumeroSerie, "
        strSentencia = strSentencia & " E.NumeroEconomico, E.NumeroContenedores"
        strSentencia = strSentencia & " FROM Equipo AS E INNER JOIN"
        strSentencia = strSentencia & " TipoEquipo AS TE ON E.IDTipoEquipo = TE.IDTipoEquipo INNER JOIN"
        strSentencia = strSentencia & " EstadoEquipo AS EE ON E.IDEstadoEquipo = EE.IDEstadoEquipo LEFT OUTER JOIN"
        strSentencia = strSentencia & " Usuario AS U ON E.IDUsuario = U.IDUsuario"
        strSentencia = strSentencia & " WHERE IDEquipo > 0"

        ' CampoBusca is compared with the enum member names; a value that matches none adds no
        ' filter, and every row with IDEquipo above 0 is returned.
        Select Case CampoBusca
            ' Numeric fields go through Numero, so ValorBusca "abc" searches for key 0, which the
            ' IDEquipo > 0 condition already excludes, giving no rows.
            Case TipoBusqueda.IDEquipo.ToString : strSentencia = strSentencia & " AND E.IDEquipo= " & Numero(ValorBusca)
            Case TipoBusqueda.IDTipoEquipo.ToString : strSentencia = strSentencia & " AND E.IDTipoEquipo= " & Numero(ValorBusca)
            ' Name fields match by prefix: ValorBusca "Lap" adds LIKE 'Lap%'. A % or _ typed into
            ' the value also acts as a LIKE wildcard.
            Case TipoBusqueda.TipoEquipo.ToString : strSentencia = strSentencia & " AND TE.Nombre LIKE '" & Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.IDEstadoEquipo.ToString : strSentencia = strSentencia & " AND E.IDEstadoEquipo= " & Numero(ValorBusca)
            Case TipoBusqueda.EstadoEquipo.ToString : strSentencia = strSentencia & " AND EE.Nombre LIKE '" & Comillas(ValorBusca) & "%'"
            Case TipoBusqueda.Nombre.ToString : strSentencia = strSentencia & " AND E.Nombre LIKE '" & Comillas(ValorBusca) & "%'"
        End Select

        strSentencia = strSentencia & Ordenamiento()


        If _EsTransaccion Then
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo", Comando)
        Else
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo")
        End If

        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

        Return dsDatos

    End Function

    ' /// <summary>
    ' ///  Selecciona  todos los objeto de la clase Equipo por IDUsuario, NumeroEconomico y/o NumeroSerie.
    ' /// </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim cDB As Object
        Dim strSentencia As String
        Dim dsDatos As DataSet

        CadenaOuter()

        cDB = TipoDB("strConnSQL")

        strSentencia = "SELECT E.IDEquipo, E.IDTipoEquipo, TE.Nombre AS NombreTipoEquipo, E.IDEstadoEquipo, EE.Nombre AS NombreEstadoEquipo, E.IDUsuario, U.Nombre AS NombreUsuario, "
        strSentencia = strSentencia & " U.ApellidoPaterno, U.ApellidoMaterno, E.Nombre, E.Garantia, E.FechaVenceGarantia, E.FechaServicioAnterior, E.FechaServicioSiguiente, E.NumeroSerie, "
        strSentencia = strSentencia & " E.NumeroEconomico, E.NumeroContenedores"
        strSentencia = strSentencia & " FROM Equipo AS E INNER JOIN"
        ' Unlike the other selects, EstadoEquipo is a left join here, so equipment with an
        ' unmatched state still returns with a NULL state name, and there is no IDEquipo > 0
        ' condition.
        strSentencia = strSentencia & " TipoEquipo AS TE ON E.IDTipoEquipo = TE.IDTipoEquipo LEFT OUTER JOIN"
        strSentencia = strSentencia & " Usuario AS U ON E.IDUsuario = U.IDUsuario LEFT OUTER JOIN"
        strSentencia = strSentencia & " EstadoEquipo AS EE ON E.IDEstadoEquipo = EE.IDEstadoEquipo"
        ' Holds for every row whose IDEstadoEquipo is not NULL, and lets each optional filter
        ' below start with AND.
        strSentencia = strSentencia & " WHERE E.IDEstadoEquipo = E.IDEstadoEquipo"
        ' Each filter is added only when its property is non-empty, and it matches exactly rather
        ' than by prefix; with all three empty, every equipment row is returned.
        If Me.IDUsuario <> Nothing Then
            strSentencia = strSentencia & " AND E.IDUsuario = '" & Comillas(Me.IDUsuario) & "'"
        End If
        If Me.NumeroSerie <> Nothing Then
            strSentencia = strSentencia & " AND E.NumeroSerie = '" & Comillas(Me.NumeroSerie) & "'"
        End If
        If Me.NumeroEconomico <> Nothing Then
            strSentencia = strSentencia & " AND E.NumeroEconomico = '" & Comillas(Me.NumeroEconomico) & "'"
        End If

        strSentencia = strSentencia & Ordenamiento()


        If _EsTransaccion Then
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo", Comando)
        Else
            dsDatos = cDB.SeleccionaDB(strSentencia, "Equipo")
        End If

        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

        Return dsDatos

    End Function

    ' /// <summary>
    ' ///  Selecciona un objeto de la clase Equipo por Proceso.
    ' /// </summary>
    Private Sub _SeleccionaProceso()
        Dim dsDatos As DataSet
        Dim dtTabla As DataTable

        ' Uses the current IDEquipo as the key; _Err then reflects the select, and the row check
        ' below can set it again.
        dsDatos = _SeleccionaLlave()

        If Not _Err Then

            ' Only the first row is read.
            dtTabla = dsDatos.Tables.Item(0)

            If dtTabla.Rows.Count > 0 Then
                Me.IDEquipo = CInt(dtTabla.Rows.Item(0).Item("IDEquipo"))
                Me.IDTipoEquipo = CInt(dtTabla.Rows.Item(0).Item("IDTipoEquipo"))
                Me.IDEstadoEquipo = CInt(dtTabla.Rows.Item(0).Item("IDEstadoEquipo"))
                Me.IDUsuario = IIf(dtTabla.Rows.Item(0).IsNull("IDUsuario"), Nothing, dtTabla.Rows.Item(0).Item("IDUsuario"))
                ' A NULL Nombre in the row becomes Nothing, as _Agrega stores an empty name as
                ' NULL.
                Me.Nombre = IIf(dtTabla.Rows.Item(0).IsNull("Nombre"), Nothing, dtTabla.Rows.Item(0).Item("Nombre"))
                Me.Garantia = IIf(dtTabla.Rows.Item(0).IsNull("Garantia"), Nothing, dtTabla.Rows.Item(0).Item("Garantia"))
                ' NULL dates come back as Nothing, that is Date.MinValue, which _Modifica writes
                ' back as NULL, so loading and saving keeps them NULL.
                Me.FechaVenceGarantia = IIf(dtTabla.Rows.Item(0).IsNull("FechaVenceGarantia"), Nothing, dtTabla.Rows.Item(0).Item("FechaVenceGarantia"))
                Me.FechaServicioAnterior = IIf(dtTabla.Rows.Item(0).IsNull("FechaServicioAnterior"), Nothing, dtTabla.Rows.Item(0).Item("FechaServicioAnterior"))
                Me.FechaServicioSiguiente = IIf(dtTabla.Rows.Item(0).IsNull("FechaServicioSiguiente"), Nothing, dtTabla.Rows.Item(0).Item("FechaServicioSiguiente"))
                Me.NumeroSerie = IIf(dtTabla.Rows.Item(0).IsNull("NumeroSerie"), Nothing, dtTabla.Rows.Item(0).Item("NumeroSerie"))
                Me.NumeroEconomico = IIf(dtTabla.Rows.Item(0).IsNull("NumeroEconomico"), Nothing, dtTabla.Rows.Item(0).Item("NumeroEconomico"))
                Me.NumeroContenedores = CInt(dtTabla.Rows.Item(0).Item("NumeroContenedores"))
                ' The name fields are set through their backing fields because their properties
                ' have no setters.
                _NombreTipoEquipo = IIf(dtTabla.Rows.Item(0).IsNull("NombreTipoEquipo"), Nothing, dtTabla.Rows.Item(0).Item("NombreTipoEquipo"))
                _NombreEstadoEquipo = IIf(dtTabla.Rows.Item(0).IsNull("NombreEstadoEquipo"), Nothing, dtTabla.Rows.Item(0).Item("NombreEstadoEquipo"))
                _NombreUsuario = IIf(dtTabla.Rows.Item(0).IsNull("NombreUsuario"), Nothing, dtTabla.Rows.Item(0).Item("NombreUsuario"))
                _ApellidoPaterno = IIf(dtTabla.Rows.Item(0).IsNull("ApellidoPaterno"), Nothing, dtTabla.Rows.Item(0).Item("ApellidoPaterno"))
                _ApellidoMaterno = IIf(dtTabla.Rows.Item(0).IsNull("ApellidoMaterno"), Nothing, dtTabla.Rows.Item(0).Item("ApellidoMaterno"))
            Else
                ' A missing row is reported as an error naming the requested key; the properties
                ' keep their previous values.
                _Err = True
                _ErrorStr = "Falta información en la entidad Equipo para el IDEquipo " & Me.IDEquipo.ToString
            End If
        End If

        ' Each variable is checked for Nothing first, so when the select failed and no table was
        ' taken, the Dispose calls are skipped.
        If dsDatos IsNot Nothing Then dsDatos.Dispose()
        dsDatos = Nothing
        If dtTabla IsNot Nothing Then dtTabla.Dispose()
        dtTabla = Nothing

    End Sub

    ' /// <summary>
    ' ///  Trae el valor máximo del campo de Equipo.
    ' /// </summary>
    Private Function _Maximo() As Long
        Dim cDB As Object
        Dim strSentencia As String
        Dim strSalida As String

        cDB = TipoDB("strConnSQL")

        ' No Comando is passed here, unlike the other statements, even after one has been set.
        strSentencia = "SELECT Max(IDEquipo) FROM Equipo"
        strSalida = cDB.CampoDB(strSentencia)

        ' The return value is set before the error is copied, so a failed query still returns a
        ' number; empty or non-numeric text gives 0 through Val.
        _Maximo = Val(strSalida)

        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr

        cDB = Nothing

    End Function

    ' /// <summary>
    ' ///  Selecciona un objeto de la clase Equipo por Proceso.
    ' /// </summary>
    Private Sub _SeleccionaProcesoGeneral()
        Dim dsDatos As DataSet
        Dim dtTabla As DataTable

        ' The filters come from IDUsuario, NumeroSerie and NumeroEconomico as currently set. With
        ' several matches, the first row in Ordenamiento's order is loaded, which is the lowest
        ' IDEquipo when no order is set.
        dsDatos = _SeleccionaBuscaGeneral()

        If Not _Err Then

            dtTabla = dsDatos.Tables.Item(0)

            If dtTabla.Rows.Count > 0 Then
                Me.IDEquipo = CInt(dtTabla.Rows.Item(0).Item("IDEquipo"))
                Me.IDTipoEquipo = CInt(dtTabla.Rows.Item(0).Item("IDTipoEquipo"))
                Me.IDEstadoEquipo = CInt(dtTabla.Rows.Item(0).Item("IDEstadoEquipo"))
                Me.IDUsuario = IIf(dtTabla.Rows.Item(0).IsNull("IDUsuario"), Nothing, dtTabla.Rows.Item(0).Item("IDUsuario"))
                Me.Nombre = IIf(dtTabla.Rows.Item(0).IsNull("Nombre"), Nothing, dtTabla.Rows.Item(0).Item("Nombre"))
                Me.Garantia = IIf(dtTabla.Rows.Item(0).IsNull("Garantia"), Nothing, dtTabla.Rows.Item(0).Item("Garantia"))
                Me.FechaVenceGarantia = IIf(dtTabla.Rows.Item(0).IsNull("FechaVenceGarantia"), Nothing, dtTabla.Rows.Item(0).Item("FechaVenceGarantia"))
                Me.FechaServicioAnterior = IIf(dtTabla.Rows.Item(0).IsNull("FechaServicioAnterior"), Nothing, dtTabla.Rows.Item(0).Item("FechaServicioAnterior"))
                Me.FechaServicioSiguiente = IIf(dtTabla.Rows.Item(0).IsNull("FechaServicioSiguiente"), Nothing, dtTabla.Rows.Item(0).Item("FechaServicioSiguiente"))
                Me.NumeroSerie = IIf(dtTabla.Rows.Item(0).IsNull("NumeroSerie"), Nothing, dtTabla.Rows.Item(0).Item("NumeroSerie"))
                Me.NumeroEconomico = IIf(dtTabla.Rows.Item(0).IsNull("NumeroEconomico"), Nothing, dtTabla.Rows.Item(0).Item("NumeroEconomico"))
                Me.NumeroContenedores = CInt(dtTabla.Rows.Item(0).Item("NumeroContenedores"))
                _NombreTipoEquipo = IIf(dtTabla.Rows.Item(0).IsNull("NombreTipoEquipo"), Nothing, dtTabla.Rows.Item(0).Item("NombreTipoEquipo"))
                _NombreEstadoEquipo = IIf(dtTabla.Rows.Item(0).IsNull("NombreEstadoEquipo"), Nothing, dtTabla.Rows.Item(0).Item("NombreEstadoEquipo"))
                _NombreUsuario = IIf(dtTabla.Rows.Item(0).IsNull("NombreUsuario"), Nothing, dtTabla.Rows.Item(0).Item("NombreUsuario"))
                _ApellidoPaterno = IIf(dtTabla.Rows.Item(0).IsNull("ApellidoPaterno"), Nothing, dtTabla.Rows.Item(0).Item("ApellidoPaterno"))
                _ApellidoMaterno = IIf(dtTabla.Rows.Item(0).IsNull("ApellidoMaterno"), Nothing, dtTabla.Rows.Item(0).Item("ApellidoMaterno"))
            Else
                _Err = True
                ' When called from _Valida, IDEquipo is 0 at this point, so the message shows key
                ' 0.
                _ErrorStr = "Falta información en la entidad Equipo para el IDEquipo " & Me.IDEquipo.ToString
            End If
        End If

        If dsDatos IsNot Nothing Then dsDatos.Dispose()
        dsDatos = Nothing
        If dtTabla IsNot Nothing Then dtTabla.Dispose()
        dtTabla = Nothing
    End Sub

    ' /// <summary>
    ' ///  Genera el valor en string que indica el campo usado para Seleccionar un objeto por Proceso
    ' /// </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        ' The TipoBusqueda values follow declaration order, the order ComboBusqueda lists them in
        ' (IDEquipo = 0, Nombre = 1 ... EstadoEquipo = 5). Any other number returns Nothing.
        Select Case Seleccion
            Case TipoBusqueda.IDEquipo : Return TipoBusqueda.IDEquipo.ToString
            Case TipoBusqueda.IDTipoEquipo : Return TipoBusqueda.IDTipoEquipo.ToString
            Case TipoBusqueda.TipoEquipo : Return TipoBusqueda.TipoEquipo.ToString
            Case TipoBusqueda.IDEstadoEquipo : Return TipoBusqueda.IDEstadoEquipo.ToString
            Case TipoBusqueda.EstadoEquipo : Return TipoBusqueda.EstadoEquipo.ToString
            Case TipoBusqueda.Nombre : Return TipoBusqueda.Nombre.ToString
        End Select

    End Function

    ' /// <summary>
    ' ///  Valida la Existencia de un Objeto de Equipo por Llave Primaria 
    ' ///  o si no, por Número Económico o Número Serie
    ' /// </summary>
    Private Function _Valida(ByVal _IDEquipo As String) As Boolean
        Dim bValida As Boolean = False

        ' Busqueda por IDEquipo
        If IsNumeric(_IDEquipo) AndAlso Math.Abs(Math.Round(CDbl(_IDEquipo))) <= Integer.MaxValue Then
            ' Reached only when the text is numeric and, once rounded, within Integer range, so
            ' CInt cannot overflow: "3000000000" skips this step, and "12.4" becomes key 12.
            Me.IDEquipo = CInt(_IDEquipo)
            _SeleccionaProceso()

            ' Err reads what _SeleccionaProceso left; a missing row sets it, and the next search
            ' runs.
            If Not Err Then
                bValida = True
            End If
        End If

        ' Busqueda por Número Económico
        If Not bValida Then
            ' The key is reset so it plays no part; any IDUsuario or NumeroSerie still on the
            ' object is also added as a filter by _SeleccionaBuscaGeneral.
            Me.IDEquipo = 0

            Me.NumeroEconomico = _IDEquipo
            _SeleccionaProcesoGeneral()

            If Not Err Then
                bValida = True
            End If
        End If

        ' Busqueda por Número de Serie
        If Not bValida Then
            Me.IDEquipo = 0
            ' The economic number is cleared so that only the serial number, plus any IDUsuario,
            ' filters this search.
            Me.NumeroEconomico = Nothing

            Me.NumeroSerie = _IDEquipo
            _SeleccionaProcesoGeneral()

            If Not Err Then
                bValida = True
            End If
        End If

        ' Se validó que el objeto de Equipo no existe
        If Not bValida Then
            ' This message replaces whatever the last failed search left in _ErrorStr, and the
            ' function returns False.
            _Err = True
            _ErrorStr = "No existe el equipo indicado"
        End If

        Return bValida

    End Function

    ' /// <summary>
    ' ///  Valida si el usuario tiene algún equipo asignado
    ' /// </summary>
    Private Function _ValidaUsuario(ByVal _IDUsuario As String) As Boolean
        Dim bValida As Boolean = False

        ' Busqueda por IDUsuario
        Dim strNumeroSerie As String = Me.NumeroSerie
        Dim strNumeroEconomico As String = Me.NumeroEconomico
        Me.NumeroSerie = Nothing
        Me.NumeroEconomico = Nothing
        Me.IDUsuario = _IDUsuario
        ' If a row is found, every property is overwritten with that user's first equipment. An
        ' empty _IDUsuario adds no filter, so any equipment row counts as found.
        _SeleccionaProcesoGeneral()

        If Not Err Then
            bValida = True
        Else
            Me.NumeroSerie = strNumeroSerie
            Me.NumeroEconomico = strNumeroEconomico
        End If

        Return bValida

    End Function

    ' /// <summary>
    ' ///  Verifica si el objeto de tipo Equipo puede ser firmado 
    ' ///  o no por el usuario especificado.
    ' /// </summary>
    Private Sub _Aparta(ByVal _IDEquipo As String, ByVal _IDUsuario As String)

        ' En caso de error no sigue continua el proceso
        If _Valida(_IDEquipo) Then
            ' IDEstadoEquipo comes from the row _Valida loaded; a value other than 1, 2 or 3
            ' matches no case, nothing is saved, and _Err stays as _Valida left it.
            Select Case IDEstadoEquipo

                Case 1
                    ' Disponible, si puede firmar
                    If IDUsuario = Nothing Then
                        ' Example: equipment in state 1 with no user, and user U1 holding none.
                        ' _ValidaUsuario returns False, its not-found error is cleared, and the
                        ' row is saved with state 2 and user U1. If U1 already holds equipment,
                        ' the object now describes that equipment, and the error names its key.
                        If Not _ValidaUsuario(_IDUsuario) Then
                            _Err = Nothing
                            _ErrorStr = Nothing
                            IDEstadoEquipo = 2
                            IDUsuario = _IDUsuario
                            _Modifica()
                        Else
                            _Err = True
                            _ErrorStr = "El usuario " & IDUsuario & " esta firmado en el equipo " & IDEquipo.ToString
                        End If
                    Else
                        If IDUsuario = _IDUsuario Then
                            _Err = Nothing
                            _ErrorStr = Nothing
                            ' This branch saves state 2 and keeps the user already recorded.
                            IDEstadoEquipo = 2
                            _Modifica()
                        Else
                            _Err = True
                            _ErrorStr = "El equipo esta en uso por el usuario " & IDUsuario
                        End If
                    End If

                Case 2
                    ' En uso, si puede firmar si lo esta utilizando el usuario _IDUsuario
                    If IDUsuario = _IDUsuario Then
                        _Err = Nothing
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "El equipo esta en uso por el usuario " & IDUsuario
                    End If

                Case 3
                    ' Descompuesto, ni firmar ni entregar
                    _Err = True
                    _ErrorStr = "El equipo esta fuera de servicio"

            End Select
        End If

    End Sub

    ' /// <summary>
    ' ///  Desfirma un equipo.
    ' /// </summary>
    Private Sub _Libera(ByVal _IDEquipo As String, ByVal _IDUsuario As String)

        ' En caso de error no sigue continua el proceso
        If _Valida(_IDEquipo) Then
            ' Runs only when _Valida found the equipment. The current state is not checked, and
            ' the user is reset only when none or the given user is recorded.
            If Me.IDUsuario = Nothing OrElse Me.IDUsuario = _IDUsuario Then
                ' State 1 and a NULL user are saved together; _Modifica also writes back every
                ' other column as _Valida loaded it, so those keep their stored values.
                Me.IDEstadoEquipo = 1
                Me.IDUsuario = Nothing
                _Modifica()
            Else
                _Err = True
                _ErrorStr = "El equipo esta en uso por el usuario " & IDUsuario
            End If
        End If

    End Sub

#End Region



#Region " Métodos Generador compatibilidad con VB 6.0 "

    ''' <summary>
    ''' The wrappers keep the public names; results are reported through Err and ErrorStr as the
    ''' private methods set them.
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

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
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

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' Without bAlias all six search fields are listed in enum order. With bAlias only IDEquipo and
    ''' Nombre are listed, at positions 0 and 1, which ComboSeleccion maps back to the same names.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then _ComboBusqueda(TipoBusqueda.IDEquipo.ToString & "," & TipoBusqueda.Nombre.ToString & "," & TipoBusqueda.IDTipoEquipo.ToString & "," & _
                                                                          TipoBusqueda.TipoEquipo.ToString & "," & TipoBusqueda.IDEstadoEquipo.ToString & "," & TipoBusqueda.EstadoEquipo.ToString, ddlBusqueda) _
        Else _ComboBusqueda(TipoBusqueda.IDEquipo.ToString & "," & TipoBusqueda.Nombre.ToString, ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Function Valida(ByVal _IDEquipo As String) As Boolean
        Return _Valida(_IDEquipo)
    End Function

    Public Sub Aparta(ByVal _IDEquipo As String, ByVal _IDUsuario As String)
        _Aparta(_IDEquipo, _IDUsuario)
    End Sub

    Public Sub Libera(ByVal _IDEquipo As String, ByVal _IDUsuario As String)
        _Libera(_IDEquipo, _IDUsuario)
    End Sub

#End Region



#Region "DropDownList"

    Public Shared Function readIndex(ByVal _IDEquipo As String) As String
        ' A fresh object, so no Comando is involved and the lookup runs on its own.
        Dim objEquipo_Class As New Equipo_Class

        ' The string is converted to Integer implicitly; non-numeric text such as "abc" throws
        ' InvalidCastException here instead of setting Err.
        objEquipo_Class.IDEquipo = _IDEquipo
        objEquipo_Class.SeleccionaProceso()

        If Not objEquipo_Class.Err Then

            ' Nothing is returned both when the lookup fails and when the stored Nombre is NULL,
            ' so callers cannot tell those two cases apart.
            Return objEquipo_Class.Nombre

        Else

            Return Nothing

        End If

    End Function


#End Region

End Class
