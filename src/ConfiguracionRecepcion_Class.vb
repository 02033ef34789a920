' Reads and writes rows of the ConfiguracionRecepcion table, which holds, for each warehouse,
' company, reception type, entity and field, whether that field is visible, editable or
' modifiable, whether it is required, and its default value. Each public method wraps a private
' one that builds a SQL string from the current property values, runs it through the object
' returned by TipoDB("strConnSQL"), and copies that object's Err and ErrorStr into the inherited
' _Err and _ErrorStr. Text values are quoted through _SQLTexto. Caller-supplied ordering is used
' only when _OrdenValido accepts it. Once Comando has been assigned, every later statement passes
' it to the database call.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Text.RegularExpressions

Public Class ConfiguracionRecepcion_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Untyped, so it holds whatever command object the caller assigns; it is read only when
    ''' _EsTransaccion is True.
    ''' </summary>
    Private _Comando
    Private _EsTransaccion As Boolean

    ''' <summary>
    ''' Starts with no command, so statements run through the plain EjecutaDB and SeleccionaDB
    ''' overloads until Comando is assigned.
    ''' </summary>
    Public Sub New()
        _EsTransaccion = False
    End Sub

    Public Property Comando()
        Get
            Return _Comando
        End Get
        Set(ByVal valor)
            _Comando = valor
            _EsTransaccion = True
        End Set
    End Property

    Private _IDBodega As Long

    ''' <summary>
    ''' First part of the five-part key (IDBodega, IDCompania, IDTipoRecepcion, Entidad, Campo) that
    ''' Elimina, Modifica and SeleccionaLlave match on; zero means "any" in SeleccionaBuscaGeneral.
    ''' </summary>
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Private _IDCompania As String

    ''' <summary>
    ''' Zero means "no company filter" in Selecciona, SeleccionaBusca and SeleccionaBuscaGeneral,
    ''' but is matched literally in the key-based statements.
    ''' </summary>
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Private _IDTipoRecepcion As Integer

    Public Property IDTipoRecepcion() As Integer
        Get
            Return _IDTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoRecepcion = Value
        End Set
    End Property

    Private _Entidad As String

    Public Property Entidad() As String
        Get
            Return _Entidad
        End Get
        Set(ByVal Value As String)
            _Entidad = Value
        End Set
    End Property

    Private _Campo As String

    Public Property Campo() As String
        Get
            Return _Campo
        End Get
        Set(ByVal Value As String)
            _Campo = Value
        End Set
    End Property

    Private _Visible As String

    Public Property Visible() As String
        Get
            Return _Visible
        End Get
        Set(ByVal Value As String)
            _Visible = Value
        End Set
    End Property

    Private _Editable As String

    Public Property Modificable() As String
        Get
            Return _Modificable
        End Get
        Set(ByVal Value As String)
            _Modificable = Value
        End Set
    End Property

    Private _Modificable As String

    Public Property Editable() As String
        Get
            Return _Editable
        End Get
        Set(ByVal Value As String)
            _Editable = Value
        End Set
    End Property

    Private _ValorDefault As String

    Public Property ValorDefault() As String
        Get
            Return _ValorDefault
        End Get
        Set(ByVal Value As String)
            _ValorDefault = Value
        End Set
    End Property

    Private _Obligatorio As String

    Public Property Obligatorio() As String
        Get
            Return _Obligatorio
        End Get
        Set(ByVal Value As String)
            _Obligatorio = Value
        End Set
    End Property

    Private _NombreBodega As String

    ''' <summary>
    ''' Name properties are read-only and are filled only by SeleccionaProceso from the joined
    ''' query; they stay Nothing otherwise.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Private _NombreCompania As String

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Private _NombreTipoRecepcion As String

    Public ReadOnly Property NombreTipoRecepcion() As String
        Get
            Return _NombreTipoRecepcion
        End Get
    End Property

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL literal, e.g. O'Brien becomes
    ''' O''Brien.
    ''' </summary>
    Private Shared Function _SQLTexto(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Returns a bare integer when the text parses as Long ("42" gives 42); otherwise it returns a
    ''' quoted, escaped literal ("4x" gives '4x'), so the comparison still forms a valid statement.
    ''' </summary>
    Private Shared Function _SQLNumero(ByVal valor As String) As String
        Dim numero As Long
        If Long.TryParse(valor, numero) Then
            Return numero.ToString()
        End If
        Return "'" & _SQLTexto(valor) & "'"
    End Function

    ''' <summary>
    ''' Allows only comma-separated names made of word characters, dots and brackets, plus a single
    ''' ASC or DESC in any case, e.g. "CR.IDBodega, Campo" with "desc" passes; a semicolon, quote or
    ''' space inside a name fails.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Return Regex.IsMatch(CStr(CampoOrdena), "^\s*[\w\.\[\]]+(\s*,\s*[\w\.\[\]]+)*\s*$") AndAlso _
               Regex.IsMatch(CStr(TipoOrdena), "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function

    Private Sub _Agrega()
        Dim oDatabase = TipoDB("strConnSQL")
        Dim SQLEX As String

        SQLEX = "INSERT INTO ConfiguracionRecepcion (IDBodega,IDCompania,IDTipoRecepcion,"
        SQLEX &= " Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio)"
        SQLEX &= " VALUES ("
        SQLEX &= IDBodega.ToString() & ","
        SQLEX &= IDCompania.ToString() & ","
        SQLEX &= IDTipoRecepcion.ToString() & ",'"
        SQLEX &= _SQLTexto(Entidad) & "','"
        SQLEX &= _SQLTexto(Campo) & "','"
        SQLEX &= _SQLTexto(Visible) & "','"
        SQLEX &= _SQLTexto(Editable) & "','"
        SQLEX &= _SQLTexto(Modificable) & "',"
        ' A ValorDefault of Nothing or an empty string compares equal to Nothing in VB, so it is
        ' stored as SQL NULL rather than ''.
        SQLEX &= IIf(ValorDefault = Nothing, "NULL", "'" & _SQLTexto(ValorDefault) & "'") + ",'"
        SQLEX &= _SQLTexto(Obligatorio) & "')"

        If _EsTransaccion Then
            oDatabase.EjecutaDB(SQLEX, Comando)
        Else
            oDatabase.EjecutaDB(SQLEX)
        End If

        _Err = oDatabase.Err
        _ErrorStr = oDatabase.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes at most the row matching all five key parts; an unmatched key is not reported as an
    ''' error by this code.
    ''' </summary>
    Private Sub _Elimina()
        Dim oDatabase = TipoDB("strConnSQL")
        Dim SQLEX As String

        SQLEX = "DELETE FROM ConfiguracionRecepcion"
        SQLEX &= " WHERE IDBodega = " & IDBodega.ToString()
        SQLEX &= " AND IDCompania = " & IDCompania.ToString()
        SQLEX &= " AND IDTipoRecepcion = " & IDTipoRecepcion.ToString()
        SQLEX &= " AND Entidad = '" & _SQLTexto(Entidad) + "'"
        SQLEX &= " AND Campo = '" & _SQLTexto(Campo) + "'"

        If _EsTransaccion Then
            oDatabase.EjecutaDB(SQLEX, Comando)
        Else
            oDatabase.EjecutaDB(SQLEX)
        End If

        _Err = oDatabase.Err
        _ErrorStr = oDatabase.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim oDatabase = TipoDB("strConnSQL")
        Dim SQLEX As String

        ' Only the five setting columns change; the key columns appear only in the WHERE clause,
        ' so moving a setting to another key needs Elimina followed by Agrega.
        SQLEX = "UPDATE ConfiguracionRecepcion SET "
        SQLEX &= " Visible = '" & _SQLTexto(Visible) & "',"
        SQLEX &= " Editable = '" & _SQLTexto(Editable) & "',"
        SQLEX &= " Modificable = '" & _SQLTexto(Modificable) & "',"
        SQLEX &= " ValorDefault = " & IIf(ValorDefault = Nothing, "NULL", "'" & _SQLTexto(ValorDefault) & "'") + ","
        SQLEX &= " Obligatorio = '" & _SQLTexto(Obligatorio) & "'"
        SQLEX &= " WHERE IDBodega = " & IDBodega.ToString()
        SQLEX &= " AND IDCompania = " & IDCompania.ToString()
        SQLEX &= " AND IDTipoRecepcion = " & IDTipoRecepcion.ToString()
        SQLEX &= " AND Entidad = '" & _SQLTexto(Entidad) + "'"
        SQLEX &= " AND Campo = '" & _SQLTexto(Campo) + "'"

        If _EsTransaccion Then
            oDatabase.EjecutaDB(SQLEX, Comando)
        Else
            oDatabase.EjecutaDB(SQLEX)
        End If

        _Err = oDatabase.Err
        _ErrorStr = oDatabase.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim oDatabase = TipoDB("strConnSQL")
        Dim SQLEX As String
        ' Inner joins drop any configuration row whose warehouse-company pair, warehouse, company
        ' or reception type has no matching row, so such rows never appear in the result.
        SQLEX = "SELECT CR.IDBodega, B.Nombre AS NombreBodega, CR.IDCompania, C.Nombre AS NombreCompania, CR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        SQLEX &= " CR.Entidad, CR.Campo, CR.Visible, CR.Editable, CR.Modificable, CR.ValorDefault, CR.Obligatorio"
        SQLEX &= " FROM ConfiguracionRecepcion AS CR INNER JOIN"
        SQLEX &= " BodegaCompania AS BC ON CR.IDBodega = BC.IDBodega AND CR.IDCompania = BC.IDCompania INNER JOIN"
        SQLEX &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        SQLEX &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        SQLEX &= " TipoRecepcion AS TR ON CR.IDTipoRecepcion = TR.IDTipoRecepcion"
        ' "1 = 1" lets each optional filter be appended with a leading AND.
        SQLEX &= " WHERE 1 = 1"

        If IDCompania <> 0 Then
            SQLEX &= " AND CR.IDCompania = " & IDCompania.ToString
        End If

        ' When either ordering value is unset, _OrdenValido is not evaluated; an unset or rejected
        ' ordering falls back to the key order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            SQLEX &= " ORDER BY CR.IDBodega,CR.IDCompania,CR.IDTipoRecepcion,Entidad,Campo"
        Else
            ' Caller text is concatenated directly here, so it relies on _OrdenValido having
            ' accepted it.
            SQLEX &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _Selecciona = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion", Comando)
        Else
            _Selecciona = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion")
        End If

        _Err = oDatabase.Err
        _ErrorStr = oDatabase.ErrorStr
    End Function

    ''' <summary>
    ''' Uses the same joins as Selecciona but matches the full key, so it returns zero or one row;
    ''' SeleccionaProceso depends on that.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oDatabase = TipoDB("strConnSQL")
        Dim SQLEX As String
        SQLEX = "SELECT CR.IDBodega, B.Nombre AS NombreBodega, CR.IDCompania, C.Nombre AS NombreCompania, CR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        SQLEX &= " CR.Entidad, CR.Campo, CR.Visible, CR.Editable, CR.Modificable, CR.ValorDefault, CR.Obligatorio"
        SQLEX &= " FROM ConfiguracionRecepcion AS CR INNER JOIN"
        SQLEX &= " BodegaCompania AS BC ON CR.IDBodega = BC.IDBodega AND CR.IDCompania = BC.IDCompania INNER JOIN"
        SQLEX &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        SQLEX &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        SQLEX &= " TipoRecepcion AS TR ON CR.IDTipoRecepcion = TR.IDTipoRecepcion"
        SQLEX &= " WHERE CR.IDBodega = " & IDBodega.ToString()
        SQLEX &= " AND CR.IDCompania = " & IDCompania.ToString()
        SQLEX &= " AND CR.IDTipoRecepcion = " & IDTipoRecepcion.ToString()
        SQLEX &= " AND Entidad = '" & _SQLTexto(Entidad) + "'"
        SQLEX &= " AND Campo = '" & _SQLTexto(Campo) + "'"

        If _EsTransaccion Then
            _SeleccionaLlave = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion", Comando)
        Else
            _SeleccionaLlave = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion")
        End If

        _Err = oDatabase.Err
        _ErrorStr = oDatabase.ErrorStr
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim oDatabase = TipoDB("strConnSQL")
        Dim SQLEX As String
        SQLEX = "SELECT CR.IDBodega, B.Nombre AS NombreBodega, CR.IDCompania, C.Nombre AS NombreCompania, CR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        SQLEX &= " CR.Entidad, CR.Campo, CR.Visible, CR.Editable, CR.Modificable, CR.ValorDefault, CR.Obligatorio"
        SQLEX &= " FROM ConfiguracionRecepcion AS CR INNER JOIN"
        SQLEX &= " BodegaCompania AS BC ON CR.IDBodega = BC.IDBodega AND CR.IDCompania = BC.IDCompania INNER JOIN"
        SQLEX &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        SQLEX &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        SQLEX &= " TipoRecepcion AS TR ON CR.IDTipoRecepcion = TR.IDTipoRecepcion"
        SQLEX &= " WHERE 1 = 1"

        If IDCompania <> 0 Then
            SQLEX &= " AND CR.IDCompania = " & IDCompania.ToString
        End If

        ' CampoBusca selects which column ValorBusca filters: ID columns use exact numeric
        ' equality, text columns use a prefix LIKE. For example, "Bodega" with "Nor" gives
        ' B.Nombre LIKE 'Nor%'. Any other CampoBusca adds no filter.
        Select Case CampoBusca
            Case "IDBodega"
                SQLEX &= " AND CR.IDBodega = " + _SQLNumero(ValorBusca)
            Case "Bodega"
                SQLEX &= " AND B.Nombre LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "IDCompania"
                SQLEX &= " AND CR.IDCompania = " + _SQLNumero(ValorBusca)
            Case "Compania"
                SQLEX &= " AND C.Nombre LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "IDTipoRecepcion"
                SQLEX &= " AND CR.IDTipoRecepcion = " + _SQLNumero(ValorBusca)
            Case "TipoRecepcion"
                SQLEX &= " AND TR.Nombre LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "Entidad"
                SQLEX &= " AND Entidad LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "Campo"
                SQLEX &= " AND Campo LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "Visible"
                SQLEX &= " AND Visible LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "Editable"
                SQLEX &= " AND Editable LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "Modificable"
                SQLEX &= " AND Modificable LIKE '" + _SQLTexto(ValorBusca) + "%'"
            ' A prefix LIKE never matches NULL, so rows without a default are excluded whenever
            ' ValorDefault is the search field.
            Case "ValorDefault"
                SQLEX &= " AND ValorDefault LIKE '" + _SQLTexto(ValorBusca) + "%'"
            Case "Obligatorio"
                SQLEX &= " AND Obligatorio LIKE '" + _SQLTexto(ValorBusca) + "%'"
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            SQLEX &= " ORDER BY CR.IDBodega,CR.IDCompania,CR.IDTipoRecepcion,Entidad,Campo"
        Else
            SQLEX &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBusca = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion", Comando)
        Else
            _SeleccionaBusca = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion")
        End If

        _Err = oDatabase.Err
        _ErrorStr = oDatabase.ErrorStr
    End Function

    ''' <summary>
    ''' Loads the row for the current key into this object's properties; callers set the five key
    ''' properties first and then check _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ods As DataSet
        Dim odt As DataTable

        ods = _SeleccionaLlave()
        ' On a database error the properties keep their previous values.
        If Not _Err Then
            odt = ods.Tables(0)

            If odt.Rows.Count > 0 Then
                IDBodega = odt.Rows(0)("IDBodega")
                _NombreBodega = odt.Rows(0)("NombreBodega")
                IDCompania = odt.Rows(0)("IDCompania")
                _NombreCompania = odt.Rows(0)("NombreCompania")
                IDTipoRecepcion = odt.Rows(0)("IDTipoRecepcion")
                _NombreTipoRecepcion = odt.Rows(0)("NombreTipoRecepcion")
                Entidad = odt.Rows(0)("Entidad")
                Campo = odt.Rows(0)("Campo")
                Visible = odt.Rows(0)("Visible")
                Editable = odt.Rows(0)("Editable")
                Modificable = odt.Rows(0)("Modificable")
                ' Converts a database NULL to Nothing, mirroring how Agrega and Modifica write
                ' Nothing as NULL.
                ValorDefault = IIf(odt.Rows(0).IsNull("ValorDefault"), Nothing, odt.Rows(0)("ValorDefault"))
                Obligatorio = odt.Rows(0)("Obligatorio")
            Else
                ' A missing key is reported through the same error fields as a database failure,
                ' with the three numeric key parts in the message.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionRecepcion para el IDBodega,IDCompania,IDTipoRecepcion " & IDBodega.ToString() & "," & IDCompania.ToString() & "," & IDTipoRecepcion.ToString()
            End If
        End If

        ' Both objects are released whether or not the lookup succeeded.
        If Not ods Is Nothing Then
            ods.Dispose()
            ods = Nothing
        End If

        If Not odt Is Nothing Then
            odt.Dispose()
            odt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Queries the base table with no joins, so name columns are absent. Each key part filters only
    ''' when non-zero or non-empty; with all key parts unset, every row is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim oDatabase = TipoDB("strConnSQL")
        Dim SQLEX As String
        SQLEX = "SELECT IDBodega,IDCompania,IDTipoRecepcion,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio"
        SQLEX &= " FROM ConfiguracionRecepcion"
        SQLEX &= " WHERE 1 = 1"

        If IDBodega <> 0 Then
            SQLEX &= " AND IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            SQLEX &= " AND IDCompania = " & IDCompania.ToString
        End If

        If IDTipoRecepcion <> 0 Then
            SQLEX &= " AND IDTipoRecepcion = " & IDTipoRecepcion.ToString
        End If

        If Entidad <> Nothing Then
            SQLEX &= " AND Entidad = '" & _SQLTexto(Entidad) & "'"
        End If

        If Campo <> Nothing Then
            SQLEX &= " AND Campo = '" & _SQLTexto(Campo) & "'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            SQLEX &= " ORDER BY IDBodega,IDCompania,IDTipoRecepcion,Entidad,Campo"
        Else
            SQLEX &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion", Comando)
        Else
            _SeleccionaBuscaGeneral = oDatabase.SeleccionaDB(SQLEX, "ConfiguracionRecepcion")
        End If

        _Err = oDatabase.Err
        _ErrorStr = oDatabase.ErrorStr
    End Function

    ''' <summary>
    ''' Members take values 0 to 10 in the same order as the names in ComboBusqueda's list, so a
    ''' drop-down's selected index maps directly to a search field name.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDBodega
        Bodega
        IDTipoRecepcion
        TipoRecepcion
        Entidad
        Campo
        Visible
        Editable
        Modificable
        ValorDefault
        Obligatorio
    End Enum

    ''' <summary>
    ''' Turns an index into the CampoBusca text used by SeleccionaBusca, e.g. 3 gives
    ''' "TipoRecepcion". An index outside 0 to 10 matches no case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDTipoRecepcion
                Return "IDTipoRecepcion"
            Case TipoBusqueda.TipoRecepcion
                Return "TipoRecepcion"
            Case TipoBusqueda.Entidad
                Return "Entidad"
            Case TipoBusqueda.Campo
                Return "Campo"
            Case TipoBusqueda.Visible
                Return "Visible"
            Case TipoBusqueda.Editable
                Return "Editable"
            Case TipoBusqueda.Modificable
                Return "Modificable"
            Case TipoBusqueda.ValorDefault
                Return "ValorDefault"
            Case TipoBusqueda.Obligatorio
                Return "Obligatorio"
        End Select
    End Function

    ''' <summary>
    ''' The public members simply forward to their private counterparts; error state is read
    ''' afterwards from the inherited error fields.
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
    ''' The name list must keep the TipoBusqueda order, or ComboSeleccion will return the wrong
    ''' field for a selected index.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        _ComboBusqueda("IDBodega,Bodega,IDTipoRecepcion,TipoRecepcion,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' "Recepcion" is the only entity offered, and it is the only value ComboCampo handles.
    ''' </summary>
    Public Sub ComboEntidad(ByRef ddlEntidad)
        _ComboBusqueda("Recepcion", ddlEntidad)
    End Sub

    ''' <summary>
    ''' Fills the field list for the selected entity; any value other than "Recepcion" makes no
    ''' call, so ddlCampo is left as it was.
    ''' </summary>
    Public Sub ComboCampo(ByVal ddlEntidad As DropDownList, ByRef ddlCampo As Object)
        Select Case ddlEntidad.SelectedValue
            Case "Recepcion"
                _ComboBusqueda("NombreOperador,Peso,PlacaRemolque1,PlacaRemolque2,NoEcoTractor,NoEcoRemolque1,NoEcoRemolque2,Observacion,Nota1,Nota2", ddlCampo)
        End Select
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Builds a temporary instance, loads the row for the given key, and returns its default value.
    ''' The result is Nothing for a NULL default, a missing row (which _SeleccionaProceso flags as
    ''' an error) or a database error, so callers cannot tell these cases apart.
    ''' </summary>
    Public Shared Function readValorDefault(ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _TipoRecepcion As Integer, ByVal _Entidad As String, ByVal _Campo As String) As String
        Dim oConfiguracionRecepcion As New ConfiguracionRecepcion_Class
        oConfiguracionRecepcion.IDBodega = _IDBodega
        oConfiguracionRecepcion.IDCompania = _IDCompania
        oConfiguracionRecepcion.IDTipoRecepcion = _TipoRecepcion
        oConfiguracionRecepcion.Entidad = _Entidad
        oConfiguracionRecepcion.Campo = _Campo
        oConfiguracionRecepcion.SeleccionaProceso()
        If Not oConfiguracionRecepcion.Err Then
            Return oConfiguracionRecepcion.ValorDefault
        Else
            Return Nothing
        End If
    End Function

End Class
