' Maps one row of the TipoContenedor table onto twelve properties and runs inserts, updates,
' deletes, a max-key query and selects against it by building SQL text from those properties.
' Callers set the properties first, then call a public method, which delegates to a private one of
' the same name prefixed with an underscore. Each operation that reaches the database leaves its
' outcome in _Err and _ErrorStr, inherited from ErrorGenerica_Class, so the caller checks them
' after the call. In stored form, a zero number or an empty or Nothing text maps to NULL, and
' SeleccionaProceso maps NULL back to zero or Nothing when it loads a row.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient


Public Class TipoContenedor_Class
    Inherits ErrorGenerica_Class


#Region "Declaracion de Variables"

    ''' <summary>
    ''' Primary key. Agrega does not generate it, so it must be set before inserting, and Elimina,
    ''' Modifica and the key select all filter on it.
    ''' </summary>
    Private _IDTipoContenedor As Int32
    Public Property IDTipoContenedor() As Int32
        Get
            IDTipoContenedor = _IDTipoContenedor
        End Get
        Set(ByVal value As Int32)
            _IDTipoContenedor = value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Nombre = _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    ''' <summary>
    ''' Zero stands for "no value": Agrega and Modifica write 0 here as NULL, and SeleccionaProceso
    ''' reads NULL back as 0.
    ''' </summary>
    Private _UnidadPorCaja As Double
    Public Property UnidadPorCaja() As Double
        Get
            UnidadPorCaja = _UnidadPorCaja
        End Get
        Set(ByVal value As Double)
            _UnidadPorCaja = value
        End Set
    End Property

    Private _CajaXContenedor As Double
    Public Property CajaXContenedor() As Double
        Get
            CajaXContenedor = _CajaXContenedor
        End Get
        Set(ByVal value As Double)
            _CajaXContenedor = value
        End Set
    End Property

    Private _IDUbicacionInicial As Int32
    Public Property IDUbicacionInicial() As Int32
        Get
            IDUbicacionInicial = _IDUbicacionInicial
        End Get
        Set(ByVal value As Int32)
            _IDUbicacionInicial = value
        End Set
    End Property

    Private _IDUbicacionFinal As Int32
    Public Property IDUbicacionFinal() As Int32
        Get
            IDUbicacionFinal = _IDUbicacionFinal
        End Get
        Set(ByVal value As Int32)
            _IDUbicacionFinal = value
        End Set
    End Property

    Private _IDMotivoAjuste As Int32
    Public Property IDMotivoAjuste() As Int32
        Get
            IDMotivoAjuste = _IDMotivoAjuste
        End Get
        Set(ByVal value As Int32)
            _IDMotivoAjuste = value
        End Set
    End Property

    Private _IDClaseMotivoAjuste As Int32
    Public Property IDClaseMotivoAjuste() As Int32
        Get
            IDClaseMotivoAjuste = _IDClaseMotivoAjuste
        End Get
        Set(ByVal value As Int32)
            _IDClaseMotivoAjuste = value
        End Set
    End Property

    Private _IDTipoIngreso As Int32
    Public Property IDTipoIngreso() As Int32
        Get
            IDTipoIngreso = _IDTipoIngreso
        End Get
        Set(ByVal value As Int32)
            _IDTipoIngreso = value
        End Set
    End Property

    ''' <summary>
    ''' In VB, comparing a String to Nothing is also true for "", so an empty IDOrigen, IDProducto
    ''' or IDEstadoCalidad is saved as NULL, just like Nothing.
    ''' </summary>
    Private _IDOrigen As String
    Public Property IDOrigen() As String
        Get
            IDOrigen = _IDOrigen
        End Get
        Set(ByVal value As String)
            _IDOrigen = value
        End Set
    End Property

    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property

    Private _IDEstadoCalidad As String
    Public Property IDEstadoCalidad() As String
        Get
            IDEstadoCalidad = _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property
#End Region

#Region "Consultas SQL"

#Region "Constantes de clase privadas"
#End Region


    Private Sub _Agrega()
        ' TipoDB returns an Object, so EjecutaDB, Err and ErrorStr are bound late and resolved
        ' only at run time.
        Dim DB As Object = TipoDB("strConnSQL")
        Dim SQL As String
        ' Values are concatenated as literals. Single quotes in text are doubled, and doubles use
        ' InvariantCulture so that 2.5 becomes "2.5" and never "2,5", which would add a column to
        ' the VALUES list. Nombre is always quoted, while the other optional columns become NULL
        ' when zero or empty.
        SQL = "INSERT INTO TipoContenedor (" &
            "IDTipoContenedor," &
            "Nombre," &
            "UnidadPorCaja," &
            "CajaXContenedor," &
            "IDUbicacionInicial," &
            "IDUbicacionFinal," &
            "IDMotivoAjuste," &
            "IDClaseMotivoAjuste," &
            "IDTipoIngreso," &
            "IDOrigen," &
            "IDProducto," &
            "IDEstadoCalidad" &
            ")" &
            " VALUES (" &
            IDTipoContenedor.ToString & "," &
            "'" & Replace(Nombre, "'", "''") & "'," &
            IIf(UnidadPorCaja = 0, "NULL", UnidadPorCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," &
            IIf(CajaXContenedor = 0, "NULL", CajaXContenedor.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," &
            IIf(IDUbicacionInicial = 0, "NULL", IDUbicacionInicial.ToString) & "," &
            IIf(IDUbicacionFinal = 0, "NULL", IDUbicacionFinal.ToString) & "," &
            IIf(IDMotivoAjuste = 0, "NULL", IDMotivoAjuste.ToString) & "," &
            IIf(IDClaseMotivoAjuste = 0, "NULL", IDClaseMotivoAjuste.ToString) & "," &
            IIf(IDTipoIngreso = 0, "NULL", IDTipoIngreso.ToString) & "," &
            IIf(IDOrigen = Nothing, "NULL", "'" & Replace(IDOrigen, "'", "''") & "'") & "," &
            IIf(IDProducto = Nothing, "NULL", "'" & Replace(IDProducto, "'", "''") & "'") & "," &
            IIf(IDEstadoCalidad = Nothing, "NULL", "'" & Replace(IDEstadoCalidad, "'", "''") & "'") &
            ")"

        ' The outcome of the statement is copied into the inherited error fields right after it
        ' runs, and no exception handling is done here.
        DB.EjecutaDB(SQL)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by key only. A key of 0 produces "WHERE IDTipoContenedor = 0".
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim SQL As String

        SQL = "DELETE FROM TipoContenedor"
        SQL = SQL & " WHERE IDTipoContenedor = " & IDTipoContenedor.ToString
        DB.EjecutaDB(SQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites every column except the key with the same NULL rules as _Agrega. Setting a numeric
    ''' property to 0 before calling this clears that column to NULL.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim SQL As String

        SQL = "UPDATE TipoContenedor SET "
        SQL = SQL & " Nombre = '" & Replace(Nombre, "'", "''") & "',"
        SQL = SQL & " UnidadPorCaja = " & IIf(UnidadPorCaja = 0, "NULL", UnidadPorCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        SQL = SQL & " CajaXContenedor = " & IIf(CajaXContenedor = 0, "NULL", CajaXContenedor.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        SQL = SQL & " IDUbicacionInicial = " & IIf(IDUbicacionInicial = 0, "NULL", IDUbicacionInicial.ToString) & ","
        SQL = SQL & " IDUbicacionFinal = " & IIf(IDUbicacionFinal = 0, "NULL", IDUbicacionFinal.ToString) & ","
        SQL = SQL & " IDMotivoAjuste = " & IIf(IDMotivoAjuste = 0, "NULL", IDMotivoAjuste.ToString) & ","
        SQL = SQL & " IDClaseMotivoAjuste = " & IIf(IDClaseMotivoAjuste = 0, "NULL", IDClaseMotivoAjuste.ToString) & ","
        SQL = SQL & " IDTipoIngreso = " & IIf(IDTipoIngreso = 0, "NULL", IDTipoIngreso.ToString) & ","
        SQL = SQL & " IDOrigen = " & IIf(IDOrigen = Nothing, "NULL", "'" & Replace(IDOrigen, "'", "''") & "'") & ","
        SQL = SQL & " IDProducto = " & IIf(IDProducto = Nothing, "NULL", "'" & Replace(IDProducto, "'", "''") & "'") & ","
        SQL = SQL & " IDEstadoCalidad = " & IIf(IDEstadoCalidad = Nothing, "NULL", "'" & Replace(IDEstadoCalidad, "'", "''") & "'")
        SQL = SQL & " WHERE IDTipoContenedor = " & IDTipoContenedor.ToString
        DB.EjecutaDB(SQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Val turns the text returned by CampoDB into a number and yields 0 when that text has no
    ''' numeric start.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim DB As Object = TipoDB("strConnSQL")
        Dim SQL As String

        SQL = "SELECT Max(IDTipoContenedor) FROM TipoContenedor"
        _Maximo = Val(DB.CampoDB(SQL))

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    ''' <summary>
    ''' Builds a complete SELECT, not just a condition. The value is compared with "=", and it is
    ''' not mapped to NULL the way _Agrega maps it, so searching with 0 does not match rows whose
    ''' UnidadPorCaja was saved as NULL from 0.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorUnidadPorCaja() As String
        Dim Cadena As String

        Cadena = "SELECT IDTipoContenedor,Nombre,UnidadPorCaja " _
                 & ",CajaXContenedor,IDUbicacionInicial ,IDUbicacionFinal," _
                 & " IDMotivoAjuste,IDClaseMotivoAjuste,IDTipoIngreso,IDOrigen,IDProducto,IDEstadoCalidad " _
                 & " FROM Tipocontenedor" _
                 & " WHERE UnidadPorCaja=" & UnidadPorCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)

        Return Cadena
    End Function

    ''' <summary>
    ''' The Int32 key is concatenated directly. Being an integer, it needs no quoting or culture
    ''' handling.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaLlave() As String
        Dim Cadena As String

        Cadena = "SELECT IDTipoContenedor,Nombre,UnidadPorCaja " _
                 & ",CajaXContenedor,IDUbicacionInicial ,IDUbicacionFinal," _
                 & " IDMotivoAjuste,IDClaseMotivoAjuste,IDTipoIngreso,IDOrigen,IDProducto,IDEstadoCalidad " _
                 & " FROM Tipocontenedor" _
                 & " WHERE IDTipoContenedor=" & IDTipoContenedor

        Return Cadena
    End Function

    ''' <summary>
    ''' Picks the whole SELECT text for the given option. A value outside the two enum members
    ''' leaves Condicion as Nothing, which is then handed to ObtienConsulta.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim Condicion As String = Nothing
        ' Creamos la condicion para la consulta SQL
        Select Case OpcionConsulta
            Case TipoContenedor_Class.OpcionConsulta.SeleccionaPorUnidadPorCaja
                Condicion = _CreaCadenaSeleccionaPorUnidadPorCaja()
            Case TipoContenedor_Class.OpcionConsulta.SeleccionaLlave
                Condicion = _CreaCadenaSeleccionaLlave()
        End Select
        Return Condicion
    End Function

    Private Function _Selecciona() As DataSet
        Dim DB As New DBNew_Class
        Dim SQL As String
        Dim ds As Data.DataSet

        ' The fixed "IDTipoContenedor >0" clause lets each optional filter start with " AND" and
        ' also excludes rows with a key of zero or less.
        SQL = "SELECT IDTipoContenedor ,Nombre ,UnidadPorCaja "
        SQL = SQL & ",CajaXContenedor,IDUbicacionInicial ,IDUbicacionFinal,"
        SQL = SQL & " IDMotivoAjuste,IDClaseMotivoAjuste,IDTipoIngreso,IDOrigen,IDProducto,IDEstadoCalidad "
        SQL = SQL & "  FROM TipoContenedor "
        SQL = SQL & " WHERE IDTipoContenedor >0 "

        ' For Int32, "<> Nothing" means "<> 0", so the key filter is applied only when a nonzero
        ' key is set.
        If IDTipoContenedor <> Nothing Then
            SQL = SQL & " AND IDTipoContenedor = " & IDTipoContenedor
        End If

        ' Prefix match. Nombre "Caj" gives "Nombre LIKE 'Caj%'", and an empty Nombre adds no
        ' filter.
        If Nombre <> Nothing Then
            SQL = SQL & " AND Nombre LIKE '" & Replace(Nombre, "'", "''") & "%'"
        End If

        ds = DB.ObtienConsulta(SQL)

        ' Only the first table is checked. An empty result returns Nothing with _Err True, so
        ' callers must test for Nothing before using the DataSet.
        If ds.Tables(0).Rows.Count > 0 Then
            _Err = False
            _ErrorStr = ""
            _Selecciona = ds
        Else
            _Err = True
            _ErrorStr = "Falta información en la entidad TipoContenedor"
            _Selecciona = Nothing
        End If

    End Function

    ''' <summary>
    ''' Takes an Integer so the public overload can pass an OpcionConsulta member, which widens to
    ''' its value: 0 for SeleccionaPorUnidadPorCaja and 1 for SeleccionaLlave.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim DB As New DBNew_Class
        Dim SQL As String
        Dim ds As Data.DataSet

        ' Creamos la condicion para la consulta SQL
        SQL = _CreaCondicion(OpcionConsulta)

        ds = DB.ObtienConsulta(SQL)

        If ds.Tables(0).Rows.Count > 0 Then
            _Err = False
            _ErrorStr = ""
            _Selecciona = ds
        Else
            _Err = True
            _ErrorStr = "Falta información en la entidad TipoContenedor"
            _Selecciona = Nothing
        End If
    End Function

    ''' <summary>
    ''' Same query path as the option-based _Selecciona, but it copies the first row into the
    ''' properties so that a following Modifica or Elimina acts on that row.
    ''' </summary>
    Private Function _SeleccionaProceso(ByVal OpcionConsulta As Integer) As DataSet
        Dim DB As New DBNew_Class
        Dim SQL As String
        Dim ds As DataSet

        ' Creamos la condicion para la consulta SQL
        SQL = _CreaCondicion(OpcionConsulta)

        ds = DB.ObtienConsulta(SQL)

        If ds.Tables(0).Rows.Count > 0 Then
            _Err = False
            _ErrorStr = ""
            ' The key and Nombre are assigned without a NULL check, unlike the columns below them.
            IDTipoContenedor = ds.Tables(0).Rows(0)("IDTipoContenedor")
            Nombre = ds.Tables(0).Rows(0)("Nombre")
            ' A NULL column becomes Nothing, which for the numeric properties means 0, matching
            ' how _Agrega and _Modifica write zero as NULL. When the query by UnidadPorCaja
            ' matches several rows, only the first one is loaded.
            UnidadPorCaja = IIf(ds.Tables(0).Rows(0).IsNull("UnidadPorCaja"), Nothing, ds.Tables(0).Rows(0)("UnidadPorCaja"))
            CajaXContenedor = IIf(ds.Tables(0).Rows(0).IsNull("CajaXContenedor"), Nothing, ds.Tables(0).Rows(0)("CajaXContenedor"))
            IDUbicacionInicial = IIf(ds.Tables(0).Rows(0).IsNull("IDUbicacionInicial"), Nothing, ds.Tables(0).Rows(0)("IDUbicacionInicial"))
            IDUbicacionFinal = IIf(ds.Tables(0).Rows(0).IsNull("IDUbicacionFinal"), Nothing, ds.Tables(0).Rows(0)("IDUbicacionFinal"))
            IDMotivoAjuste = IIf(ds.Tables(0).Rows(0).IsNull("IDMotivoAjuste"), Nothing, ds.Tables(0).Rows(0)("IDMotivoAjuste"))
            IDClaseMotivoAjuste = IIf(ds.Tables(0).Rows(0).IsNull("IDClaseMotivoAjuste"), Nothing, ds.Tables(0).Rows(0)("IDClaseMotivoAjuste"))
            IDTipoIngreso = IIf(ds.Tables(0).Rows(0).IsNull("IDTipoIngreso"), Nothing, ds.Tables(0).Rows(0)("IDTipoIngreso"))
            IDOrigen = IIf(ds.Tables(0).Rows(0).IsNull("IDOrigen"), Nothing, ds.Tables(0).Rows(0)("IDOrigen"))
            IDProducto = IIf(ds.Tables(0).Rows(0).IsNull("IDProducto"), Nothing, ds.Tables(0).Rows(0)("IDProducto"))
            IDEstadoCalidad = IIf(ds.Tables(0).Rows(0).IsNull("IDEstadoCalidad"), Nothing, ds.Tables(0).Rows(0)("IDEstadoCalidad"))
        Else
            ' On an empty result the properties keep whatever values they held before the call.
            _Err = True
            _ErrorStr = "Falta información en la entidad TipoContenedor"
        End If

        ' Unlike _Selecciona, this returns the DataSet even when it has no rows, so emptiness
        ' shows only through _Err.
        _SeleccionaProceso = ds
    End Function

#End Region

#Region "Public"

    ''' <summary>
    ''' Chooses which SELECT _CreaCondicion builds. The order of the members sets their numeric
    ''' values, 0 and 1.
    ''' </summary>
    Public Enum OpcionConsulta
        SeleccionaPorUnidadPorCaja
        SeleccionaLlave
    End Enum

    ''' <summary>
    ''' IDTipoContenedor of the pallet container type, as Ubica_Class compares it.
    ''' </summary>
    Public Enum TipoContenedorEnum
        Pallet = 1
    End Enum

    ''' <summary>
    ''' Inserts the current property values as a new row, and IDTipoContenedor must already hold an
    ''' unused key.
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
    ''' Returns the highest stored key, read through the late-bound TipoDB object, not DBNew_Class.
    ''' </summary>
    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    ''' <summary>
    ''' Filters by key and name prefix only when they are set, and returns every matching row.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    ''' <summary>
    ''' Runs the SELECT chosen by OpcionConsulta without changing any property.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    ''' <summary>
    ''' Runs the chosen SELECT and loads the first matching row into this object's properties.
    ''' </summary>
    Public Function SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        SeleccionaProceso = _SeleccionaProceso(OpcionConsulta)
    End Function
#End Region

End Class
