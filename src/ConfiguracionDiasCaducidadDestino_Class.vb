' Keeps the number of expiry days set for each pair of output type and destination, and handles
' that row's inserts, updates, deletes and reads. Each query is built as a SQL string and run
' through the object returned by TipoDB("strConnSQL"). After each call, the outcome is copied into
' _Err and _ErrorStr, so callers must check those after every public method. The key for inserts,
' updates, deletes and SeleccionaLlave is the pair IDDestino and IDTipoSalida, so both properties
' must be set first. SeleccionaProceso reads that key back into the name and day properties.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text.RegularExpressions

Public Class ConfiguracionDiasCaducidadDestino_Class
    Inherits EntidadGenerica_Class

#Region "Auto_Implementadas"
    Private _IDTipoSalida As Integer
    Private _IDDestino As String
    Private _DiasCaducidad As Integer

    ''' <summary>
    ''' Filled only by the joins with TipoSalida and Destino in the reads; inserts and updates never
    ''' write them.
    ''' </summary>
    Private _NombreTipoSalida As String
    Private _NombreDestino As String

    Public Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal value As Integer)
            _IDTipoSalida = value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal value As String)
            _IDDestino = value
        End Set
    End Property

    Public Property DiasCaducidad() As Integer
        Get
            Return _DiasCaducidad
        End Get
        Set(ByVal value As Integer)
            _DiasCaducidad = value
        End Set
    End Property

    Public Property NombreTipoSalida() As String
        Get
            Return _NombreTipoSalida
        End Get
        Set(ByVal value As String)
            _NombreTipoSalida = value
        End Set
    End Property

    Public Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
        Set(ByVal value As String)
            _NombreDestino = value
        End Set
    End Property


#End Region

#Region "Metodos_Generador"

    ''' <summary>
    ''' Text values have each single quote doubled before being placed between quotes, so IDDestino
    ''' "O'Sur" becomes 'O''Sur'. Integer values are written as plain digits.
    ''' </summary>
    Private Sub _Agrega()

        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")


        strSQL = "INSERT INTO ConfiguracionDiasCaducidadDestino (IDTipoSalida,"
        strSQL = strSQL & " IDDestino,DiasCaducidad)"
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & IDTipoSalida.ToString & ",'"
        strSQL = strSQL & Replace(IDDestino, "'", "''") & "',"
        strSQL = strSQL & DiasCaducidad.ToString & ")"

        oData.EjecutaDB(strSQL)

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr


    End Sub

    ''' <summary>
    ''' Deletes at most the one row that matches both key parts.
    ''' </summary>
    Private Sub _Elimina()
        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")

        strSQL = "DELETE FROM ConfiguracionDiasCaducidadDestino"
        strSQL = strSQL & " WHERE IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        strSQL = strSQL & "   AND IDTipoSalida = " & IDTipoSalida.ToString

        oData.EjecutaDB(strSQL)

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' Only DiasCaducidad changes. A key that matches no row updates nothing, and this method does
    ''' not report that case.
    ''' </summary>
    Private Sub _Modifica()

        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")

        strSQL = "UPDATE ConfiguracionDiasCaducidadDestino SET "
        strSQL = strSQL & " DiasCaducidad = " & DiasCaducidad.ToString
        strSQL = strSQL & " WHERE IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        strSQL = strSQL & " AND IDTipoSalida = " & IDTipoSalida.ToString

        oData.EjecutaDB(strSQL)

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        Dim ods As DataSet
        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")
        strSQL = "SELECT CDCD.IDTipoSalida,TS.Nombre NombreTipoSalida,CDCD.IDDestino,D.Nombre NombreDestino,CDCD.DiasCaducidad"
        strSQL = strSQL & " FROM ConfiguracionDiasCaducidadDestino CDCD INNER JOIN TipoSalida TS on CDCD.IDTipoSalida= TS.IDTipoSalida"
        strSQL = strSQL & " inner join Destino D on CDCD.IDDestino= D.IDDestino"

        ' In VB an empty string equals Nothing, so a blank field or direction also gives the
        ' default order. Or and OrElse have the same precedence here, so the pattern check is
        ' skipped when either value is blank.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY CDCD.IDDestino,CDCD.IDTipoSalida,CDCD.DiasCaducidad"
        Else
            ' For example, CampoOrdena "D.Nombre" with TipoOrdena "desc" gives "ORDER BY D.Nombre
            ' desc". With several columns, SQL applies the direction only to the last one.
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ods = oData.SeleccionaDB(strSQL, "ConfiguracionDiasCaducidadDestino")

        _Selecciona = ods

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Function

    ''' <summary>
    ''' Returns the joined row for the current key. Because of the inner joins, a row whose output
    ''' type or destination is missing from its table is not returned.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim ods As DataSet
        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")

        strSQL = "SELECT CDCD.IDTipoSalida,TS.Nombre NombreTipoSalida,CDCD.IDDestino,D.Nombre NombreDestino,CDCD.DiasCaducidad"
        strSQL = strSQL & " FROM ConfiguracionDiasCaducidadDestino CDCD inner join TipoSalida TS on CDCD.IDTipoSalida= TS.IDTipoSalida"
        strSQL = strSQL & " inner join Destino D on CDCD.IDDestino= D.IDDestino"
        strSQL = strSQL & " WHERE CDCD.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        strSQL = strSQL & " AND CDCD.IDTipoSalida = " & IDTipoSalida.ToString

        ods = oData.SeleccionaDB(strSQL, "ConfiguracionDiasCaducidadDestino")

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        _SeleccionaLlave = ods

    End Function

    ''' <summary>
    ''' CampoBusca picks a filter added after the always-true "WHERE 1=1". Any other field name adds
    ''' nothing and returns every row.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim ods As DataSet
        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")
        strSQL = "SELECT CDCD.IDTipoSalida,TS.Nombre NombreTipoSalida,CDCD.IDDestino,D.Nombre NombreDestino,CDCD.DiasCaducidad"
        strSQL = strSQL & " FROM ConfiguracionDiasCaducidadDestino CDCD inner join TipoSalida TS on CDCD.IDTipoSalida= TS.IDTipoSalida"
        strSQL = strSQL & " inner join Destino D on CDCD.IDDestino= D.IDDestino"
        strSQL = strSQL & " WHERE 1=1"

        Select Case CampoBusca

            Case "IDTipoSalida"
                ' Val reads only a leading number, so "12abc" searches for 12 and "abc" searches
                ' for 0.
                strSQL = strSQL & " AND CDCD.IDTipoSalida = " & Val(ValorBusca).ToString
            Case "NombreTipoSalida"
                ' A prefix match: "Ven" matches every name starting with "Ven".
                strSQL = strSQL & " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                strSQL = strSQL & " AND CDCD.IDDestino = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "NombreDestino"
                strSQL = strSQL & " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY  CDCD.IDDestino,CDCD.IDTipoSalida,CDCD.DiasCaducidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' The returned table is named "ConfiguracionSurtido", not after this entity, so a lookup
        ' by table name must use that name.
        ods = oData.SeleccionaDB(strSQL, "ConfiguracionSurtido")

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        _SeleccionaBusca = ods

    End Function

    ''' <summary>
    ''' Loads the first matching row into the properties. An empty result sets _Err and a message
    ''' instead, and a failed query leaves the properties as they were.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim ods As DataSet
        Dim odt As DataTable

        ods = _SeleccionaLlave()

        If _Err = False Then

            odt = ods.Tables(0)

            If odt.Rows.Count() > 0 Then

                IDTipoSalida = odt.Rows(0)("IDTipoSalida")
                NombreTipoSalida = odt.Rows(0)("NombreTipoSalida")
                IDDestino = odt.Rows(0)("IDDestino")
                NombreDestino = odt.Rows(0)("NombreDestino")
                ' A NULL day count becomes Nothing, which an Integer property stores as 0.
                DiasCaducidad = IIf(IsDBNull(odt.Rows(0)("DiasCaducidad")), Nothing, odt.Rows(0)("DiasCaducidad"))

            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionDiasCaducidadDestino para el IDTipoSalida,IDDestino "
            End If

        End If

        ' Both objects are disposed whether or not the read worked. When _Err was already set, odt
        ' is still Nothing and is skipped.
        If ods IsNot Nothing Then
            ods.Dispose()
            ods = Nothing
        End If

        If odt IsNot Nothing Then
            odt.Dispose()
            odt = Nothing
        End If

    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim ods As DataSet
        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")

        strSQL = "SELECT CDCD.IDTipoSalida,TS.Nombre NombreTipoSalida,CDCD.IDDestino,D.Nombre NombreDestino,CDCD.DiasCaducidad"
        strSQL = strSQL & " FROM ConfiguracionDiasCaducidadDestino CDCD INNER JOIN TipoSalida TS on CDCD.IDTipoSalida= TS.IDTipoSalida"
        strSQL = strSQL & " inner join Destino D on CDCD.IDDestino= D.IDDestino"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY CDCD.IDDestino,CDCD.IDTipoSalida,CDCD.DiasCaducidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ods = oData.SeleccionaDB(strSQL, "ConfiguracionSurtido")

        _SeleccionaBuscaGeneral = ods

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Function

    ''' <summary>
    ''' Maps a list position to the field name that _SeleccionaBusca expects. A value outside 0 to 3
    ''' matches no case, so the function returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion

            Case TipoBusqueda.IDDestino : Return "IDDestino"
            Case TipoBusqueda.NombreDestino : Return "NombreDestino"
            Case TipoBusqueda.IDTipoSalida : Return "IDTipoSalida"
            Case TipoBusqueda.NombreTipoSalida : Return "NombreTipoSalida"

        End Select

    End Function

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
        Selecciona = _Selecciona()
    End Function
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function
    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function
    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' The field names are listed in the same order as TipoBusqueda's values 0 to 3, which lets
    ''' ComboSeleccion turn the chosen position back into a name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDTipoSalida,NombreTipoSalida,IDDestino,NombreDestino", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

#Region "Propiedades_Usuario"


#End Region

#Region "Metodos_Usuarios"


#End Region

#Region "Funciones_Privadas"

    ''' <summary>
    ''' Accepts a comma-separated list of names, each with an optional single alias prefix, such as
    ''' "CDCD.IDDestino, TS.Nombre". The direction must be ASC or DESC, ignoring case and
    ''' surrounding spaces. Anything else, such as text with a semicolon or brackets, returns False,
    ''' which sends the caller to the default order.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim strTipo As String = Trim(CStr(TipoOrdena))
        Dim strIdentificador As String = "[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?"
        Return Regex.IsMatch(CStr(CampoOrdena), "^\s*" & strIdentificador & "(\s*,\s*" & strIdentificador & ")*\s*$") _
            AndAlso (String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) _
                     OrElse String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Positions in the search list. Their order must stay the same as the name list in
    ''' ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoSalida = 0
        NombreTipoSalida = 1
        IDDestino = 2
        NombreDestino = 3
    End Enum

#End Region

End Class
