' Reads and writes rows of the AreaCajon table, keyed by the pair IDBodega plus IDAreaCajon, and
' joins Bodega to expose the warehouse name. Callers set the key and Nombre properties first, then
' call a public method. Each public method forwards to a private twin that builds SQL text, runs
' it through the late-bound object returned by TipoDB, and copies that object's Err and ErrorStr
' into the inherited status fields. A zero key means "no filter" for the list and search queries,
' while SeleccionaProceso loads the first returned row back into the properties. Sorting uses the
' inherited CampoOrdena and TipoOrdena only after _OrdenaValido accepts them.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions

Public Class AreaCajon_Class
    Inherits EntidadGenerica_Class

    Private _IDBodega As Integer
    Private _IDAreaCajon As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Filled only by _SeleccionaProceso from the joined Bodega.Nombre; there is no setter, so it
    ''' stays Nothing until a load succeeds.
    ''' </summary>
    Private _NombreBodega As String
    ''' <summary>
    ''' Members take the values 0 to 3 in declaration order, which _ComboSeleccion maps to the field
    ''' names that _SeleccionaBusca recognises.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDAreaCajon
        Nombre
    End Enum

    ''' <summary>
    ''' Alias variant: 0 maps to IDAreaCajon and 1 to Nombre, matching the two-item list
    ''' ComboBusqueda builds when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDAreaCajon
        Nombre
    End Enum

    Public Property IDBodega() As Integer

        Get
            Return _IDBodega
        End Get
        Set(ByVal Valor As Integer)
            _IDBodega = Valor
        End Set

    End Property

    Public Property IDAreaCajon() As Integer

        Get
            Return _IDAreaCajon
        End Get
        Set(ByVal Valor As Integer)
            _IDAreaCajon = Valor
        End Set

    End Property

    Public Property Nombre() As String

        Get
            Return _Nombre
        End Get
        Set(ByVal Valor As String)
            _Nombre = Valor
        End Set

    End Property

    Public ReadOnly Property NombreBodega() As String

        Get
            Return _NombreBodega
        End Get
    End Property

    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        ' Single quotes in Nombre are doubled so the text stays one SQL string literal;
        ' IDAreaCajon is written as supplied by the caller and is not generated here.
        strConsultaDB = "INSERT INTO AreaCajon(IDBodega, IDAreaCajon, Nombre)" & _
                        " VALUES (" & IDBodega.ToString & "," & IDAreaCajon.ToString & ",'" & Replace(Nombre, "'", "''") & "')"

        objDB.EjecutaDB(strConsultaDB)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        ' Deletes by the full key pair; a zero key is not skipped but compared against 0.
        strConsultaDB = "DELETE FROM AreaCajon"
        strConsultaDB += " WHERE IDBodega = " & IDBodega.ToString
        strConsultaDB += " AND IDAreaCajon = " & IDAreaCajon.ToString
        objDB.EjecutaDB(strConsultaDB)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        strConsultaDB = "UPDATE AreaCajon"
        ' Only Nombre is updated; the key pair selects the row and cannot be changed through this
        ' method.
        strConsultaDB += " SET Nombre = '" & Replace(Nombre, "'", "''") & "'"
        strConsultaDB += " WHERE IDBodega = " & IDBodega.ToString
        strConsultaDB += " AND IDAreaCajon = " & IDAreaCajon.ToString
        objDB.EjecutaDB(strConsultaDB)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        ' With bAlias True the IDAreaCajon column comes back named Identificador, so code reading
        ' the result must use that name.
        strConsultaDB = "SELECT     A.IDBodega, B.Nombre AS NombreBodega, A.IDAreaCajon"
        If bAlias Then
            strConsultaDB += " AS Identificador"
        End If
        strConsultaDB += " ,A.Nombre"
        strConsultaDB += " FROM AreaCajon AS A INNER JOIN Bodega AS B ON A.IDBodega = B.IDBodega"
        ' WHERE 1 = 1 lets every optional filter below start with AND, whichever of them apply.
        strConsultaDB += " WHERE 1 = 1"
        ' An Integer compared with Nothing is compared with 0, so a zero key skips its filter;
        ' e.g. IDBodega 3 and IDAreaCajon 0 returns every area of warehouse 3.
        If IDBodega <> Nothing Then
            strConsultaDB += " AND A.IDBodega = " & IDBodega.ToString
        End If
        If IDAreaCajon <> Nothing Then
            strConsultaDB += " AND A.IDAreaCajon = " & IDAreaCajon.ToString
        End If
        ' The caller's sort text is appended as given only after validation; otherwise the default
        ' order by warehouse then area applies, which also decides which row _SeleccionaProceso
        ' loads.
        If _OrdenaValido() Then
            strConsultaDB += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            strConsultaDB += " ORDER BY A.IDBodega, IDAreaCajon"
        End If
        _Selecciona = objDB.SeleccionaDB(strConsultaDB, "AreaCajon")
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        ' Exact lookup by both keys with no zero check; _SeleccionaProceso calls it only when both
        ' keys are nonzero.
        strConsultaDB = "SELECT A.IDBodega, B.Nombre AS NombreBodega, IDAreaCajon, A.Nombre"
        strConsultaDB += " FROM AreaCajon AS A INNER JOIN Bodega AS B ON A.IDBodega = B.IDBodega"
        strConsultaDB += " WHERE A.IDBodega = " & IDBodega.ToString
        strConsultaDB += " AND IDAreaCajon = " & IDAreaCajon.ToString
        _SeleccionaLlave = objDB.SeleccionaDB(strConsultaDB, "AreaCajon")
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        strConsultaDB = "SELECT A.IDBodega, B.Nombre AS NombreBodega, IDAreaCajon"
        If bAlias Then
            strConsultaDB += " AS Identificador"
        End If
        strConsultaDB += " ,A.Nombre"
        strConsultaDB += " FROM AreaCajon AS A INNER JOIN Bodega AS B ON A.IDBodega = B.IDBodega"
        strConsultaDB += " WHERE 1 = 1"
        If IDBodega <> Nothing Then
            strConsultaDB += " AND A.IDBodega = " & IDBodega.ToString
        End If

        ' CampoBusca picks one extra filter built from ValorBusca; any other value, Nothing
        ' included, adds none, which leaves only the optional IDBodega filter.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number and gives 0 for non-numeric text, e.g. "12abc"
                ' becomes 12; invariant culture keeps a decimal point in the SQL.
                strConsultaDB += " AND A.IDBodega = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)

            Case "Bodega"
                ' Prefix match: a ValorBusca of "Cen" becomes LIKE 'Cen%', with quotes doubled as
                ' in _Agrega.
                strConsultaDB += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDAreaCajon"
                strConsultaDB += " AND IDAreaCajon = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)

            Case "Nombre"
                strConsultaDB += " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

        End Select
        If _OrdenaValido() Then
            strConsultaDB += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            strConsultaDB += " ORDER BY A.IDBodega, IDAreaCajon"
        End If
        _SeleccionaBusca = objDB.SeleccionaDB(strConsultaDB, "AreaCajon")
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function

    Private Sub _SeleccionaProceso()
        Dim odsDatos As DataSet
        Dim odtTabla As DataTable

        ' When both keys are set this is an exact lookup. Otherwise the first row of the general
        ' list, in the current sort, is loaded and may overwrite the key properties; e.g. IDBodega
        ' 3 with IDAreaCajon 0 ends with the lowest area of warehouse 3.
        If IDBodega <> Nothing And IDAreaCajon <> Nothing Then
            odsDatos = _SeleccionaLlave()
        Else
            odsDatos = _Selecciona(False)
        End If

        If _Err = False Then

            odtTabla = odsDatos.Tables(0)
            If odtTabla.Rows.Count > 0 Then

                IDBodega = odtTabla.Rows(0).Item("IDBodega")
                _NombreBodega = odtTabla.Rows(0).Item("NombreBodega")
                IDAreaCajon = odtTabla.Rows(0).Item("IDAreaCajon")
                Nombre = odtTabla.Rows(0).Item("Nombre")
            Else
                ' An empty result is reported through the same status fields, so callers need only
                ' test Err.
                _Err = True
                _ErrorStr = "Falta información en la entidad AreaCajon para el IDBodega " & IDBodega.ToString & " y para el IDAreaCajon " & IDAreaCajon.ToString
            End If

        End If

        ' Runs after both success and failure; odtTabla stays Nothing when the query failed, hence
        ' the checks.
        If Not odsDatos Is Nothing Then
            odsDatos.Dispose()
            odsDatos = Nothing
        End If

        If Not odtTabla Is Nothing Then
            odtTabla.Dispose()
            odtTabla = Nothing
        End If

    End Sub

    Private Function _OrdenaValido() As Boolean
        Dim sCampo As String = CStr(CampoOrdena)
        Dim sTipo As String = CStr(TipoOrdena)

        ' Both the field list and the direction must be present; otherwise the default order
        ' applies.
        If String.IsNullOrEmpty(sCampo) OrElse String.IsNullOrEmpty(sTipo) Then
            Return False
        End If

        ' Trimming and upper-casing apply only to this check; TipoOrdena is appended unchanged,
        ' e.g. " desc " passes and is written as is.
        sTipo = sTipo.Trim().ToUpperInvariant()
        If sTipo <> "ASC" AndAlso sTipo <> "DESC" Then
            Return False
        End If

        ' Accepts one or more comma-separated names, each with an optional single alias and dot:
        ' "A.Nombre, IDAreaCajon" passes, while "A.B.C" or "Nombre DESC" fail.
        Return Regex.IsMatch(sCampo, "^\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?(\s*,\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?)*\s*$")
    End Function

    Private Function _Maximo() As Long
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        ' Highest IDAreaCajon within the current IDBodega; the scalar is turned into text and read
        ' with Val, so non-numeric text yields 0.
        strConsultaDB = "SELECT Max(IDAreaCajon) FROM AreaCajon"
        strConsultaDB += " WHERE IDBodega = " & IDBodega.ToString
        _Maximo = Val(CStr(objDB.CampoDB(strConsultaDB)))
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Turns a combo index into a field name for CampoBusca; an index outside the enum returns
    ''' Nothing, which _SeleccionaBusca treats as no filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega
                    _ComboSeleccion = "IDBodega"

                Case TipoBusqueda.Bodega
                    _ComboSeleccion = "Bodega"

                Case TipoBusqueda.IDAreaCajon
                    _ComboSeleccion = "IDAreaCajon"

                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"

            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDAreaCajon
                    _ComboSeleccion = "IDAreaCajon"

                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"

            End Select
        End If
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strConsultaDB As String

        Dim odsDatos As DataSet
        Dim odtTabla As DataTable
        Dim odrFila As DataRow

        ' Lists only the areas of the current IDBodega; unlike _Selecciona, an IDBodega of 0 is
        ' not skipped but filters on 0.
        strConsultaDB = "SELECT IDBodega, IDAreaCajon, Nombre FROM AreaCajon"
        strConsultaDB += " WHERE IDBodega = " & IDBodega.ToString
        strConsultaDB += " ORDER BY IDBodega, IDAreaCajon"

        odsDatos = objDB.SeleccionaDB(strConsultaDB, "AreaCajon")
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        If _Err = False Then

            odtTabla = odsDatos.Tables(0)
            ' The list is cleared only when the query succeeds, so on error the previous items
            ' stay.
            ComboBox.Items.Clear()

            If odtTabla.Rows.Count > 0 Then
                For Each odrFila In odtTabla.Rows
                    ComboBox.Items.Add(odrFila.Item("Nombre"))
                    ' Each item shows Nombre and carries only IDAreaCajon as its value, so the
                    ' warehouse must be known from IDBodega.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = odrFila.Item("IDAreaCajon")
                Next odrFila
            End If
        End If

        If Not odsDatos Is Nothing Then
            odsDatos.Dispose()
            odsDatos = Nothing
        End If

        If Not odtTabla Is Nothing Then
            odtTabla.Dispose()
            odtTabla = Nothing
        End If
    End Sub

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
    ''' The public members below only forward to their private versions; results and failures are
    ''' read afterwards from the returned data and the inherited Err and ErrorStr.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet

        Selecciona = _Selecciona(bAlias)

    End Function
    Public Function SeleccionaLlave() As DataSet

        SeleccionaLlave = _SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet

        SeleccionaBusca = _SeleccionaBusca(bAlias)

    End Function

    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    Public Function Maximo() As Long

        Maximo = _Maximo()

    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)

        If Not bAlias Then
            ' This order matches the TipoBusqueda values 0 to 3 that ComboSeleccion translates
            ' back into names.
            _ComboBusqueda("IDBodega, Bodega, IDAreaCajon, Nombre", ddlBusqueda)
        Else
            _ComboBusqueda("IDAreaCajon,Nombre", ddlBusqueda)
        End If

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)

    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)

        _CargaComboDB(ComboBox)

    End Sub

    ''' <summary>
    ''' Returns the area's Nombre, or Nothing when the load fails. The Long arguments are narrowed
    ''' into Integer properties, and a zero key falls back to the general list, e.g. (3, 0) returns
    ''' the name of the first area of warehouse 3.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDBodega As Long, ByVal _IDAreaCajon As Long) As String
        Dim ocDatos As New AreaCajon_Class

        ocDatos.IDBodega = _IDBodega
        ocDatos.IDAreaCajon = _IDAreaCajon

        ocDatos.SeleccionaProceso()

        If Not ocDatos.Err Then
            readIndex = ocDatos.Nombre
        Else
            readIndex = Nothing
        End If
    End Function
End Class
