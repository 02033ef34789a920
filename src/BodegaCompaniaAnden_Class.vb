' Maps rows of the BodegaCompaniaAnden table to this object's properties and back; each row is
' keyed by bodega, compania and anden and carries a Prioridad. Each public method hands off to a
' private counterpart, which builds SQL from the current property values and the inherited search
' and sort settings. That SQL runs through the object from TipoDB("strConnSQL"), and its Err and
' ErrorStr are copied into the inherited _Err and _ErrorStr. Callers set the three key properties
' before Elimina, Modifica, SeleccionaLlave or SeleccionaProceso, and check the error state
' afterwards. The three name properties are filled only by SeleccionaProceso.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text.RegularExpressions

Public Class BodegaCompaniaAnden_Class
    Inherits EntidadGenerica_Class

#Region " Variables Locales "

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDAnden As Integer
    Private _Prioridad As Integer

    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreAnden As String

#End Region

    ''' <summary>
    ''' Numbering follows the order of the list built in ComboBusqueda, so a selected index can be
    ''' turned back into a field name by _ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDAnden = 2
        Anden = 3
        Prioridad = 4
    End Enum

#Region " Constructor "

    Public Sub New()

    End Sub

#End Region

#Region " Propiedades Principales "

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

    Public Property IDAnden() As Integer
        Get
            Return _IDAnden
        End Get
        Set(ByVal Value As Integer)
            _IDAnden = Value
        End Set
    End Property

    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal Value As Integer)
            _Prioridad = Value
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

    Public ReadOnly Property NombreAnden() As String
        Get
            Return _NombreAnden
        End Get
    End Property

#End Region

#Region " Funciones y Procedimientos Privados "

    ''' <summary>
    ''' Numeric properties go straight into the statement, e.g. IDBodega 3, IDCompania 1, IDAnden 2,
    ''' Prioridad 5 gives "VALUES (3,1,2,5)".
    ''' </summary>
    Private Sub _Agrega()

        Dim objDB = TipoDB("strConnSQL")
        Dim strSQL As String

        'Consulta de adición
        strSQL = "INSERT INTO BodegaCompaniaAnden (IDBodega,IDCompania,IDAnden,Prioridad)"
        strSQL += " VALUES ("
        strSQL += IDBodega.ToString & ","
        strSQL += IDCompania.ToString & ","
        strSQL += IDAnden.ToString & ","
        strSQL += Prioridad.ToString & ")"
        objDB.EjecutaDB(strSQL)

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Matches on the full three-part key only; Prioridad plays no part in choosing the row.
    ''' </summary>
    Private Sub _Elimina()

        Dim objDB = TipoDB("strConnSQL")
        Dim strSQL As String

        'Consulta de eliminación
        strSQL = "DELETE FROM BodegaCompaniaAnden"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString
        strSQL += " AND IDAnden = " & IDAnden.ToString
        objDB.EjecutaDB(strSQL)

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Only Prioridad is written; the key columns just locate the row, so changing a key means
    ''' Elimina followed by Agrega.
    ''' </summary>
    Private Sub _Modifica()

        Dim objDB = TipoDB("strConnSQL")
        Dim strSQL As String

        'Consulta de modificación
        strSQL = "UPDATE BodegaCompaniaAnden SET "
        strSQL += " Prioridad = " & Prioridad.ToString
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString
        strSQL += " AND IDAnden = " & IDAnden.ToString
        objDB.EjecutaDB(strSQL)

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' The inner joins drop any link row whose bodega, compania or anden has no match. The anden
    ''' join uses both IDBodega and IDAnden, so an anden id identifies a record only together with
    ''' its bodega.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim objDB = TipoDB("strConnSQL")
        Dim dtsRetorno As DataSet
        Dim strSQL As String

        'Consulta de selección
        strSQL = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, C.Nombre AS NombreCompania,"
        strSQL += " BC.IDAnden, A.Nombre AS NombreAnden, Prioridad"
        strSQL += " FROM BodegaCompaniaAnden AS BC INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Anden AS A ON BC.IDBodega = A.IDBodega AND BC.IDAnden = A.IDAnden"
        strSQL += " WHERE 1 = 1"
        ' An IDCompania of 0 means no company filter, returning links for every company.
        If IDCompania <> 0 Then
            strSQL += " AND BC.IDCompania = " & IDCompania.ToString
        End If
        ' The caller's sort is used only when both CampoOrdena and TipoOrdena are set and pass
        ' _OrdenValido; otherwise rows come back in key order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Or Not _OrdenValido() Then
            strSQL += " ORDER BY BC.IDBodega, BC.IDCompania, BC.IDAnden"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        dtsRetorno = objDB.SeleccionaDB(strSQL, "BodegaCompaniaAnden")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsRetorno

    End Function

    ''' <summary>
    ''' No zero check here, unlike _Selecciona: the three key values are matched exactly, so a key
    ''' left at 0 only matches rows stored with 0.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim objDB = TipoDB("strConnSQL")
        Dim dtsRetorno As DataSet
        Dim strSQL As String

        'Consulta de selección
        strSQL = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, C.Nombre AS NombreCompania,"
        strSQL += " BC.IDAnden, A.Nombre AS NombreAnden, Prioridad"
        strSQL += " FROM BodegaCompaniaAnden AS BC INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Anden AS A ON BC.IDBodega = A.IDBodega AND BC.IDAnden = A.IDAnden"
        strSQL += " WHERE BC.IDBodega = " & IDBodega.ToString
        strSQL += " AND BC.IDCompania = " & IDCompania.ToString
        strSQL += " AND BC.IDAnden = " & IDAnden.ToString
        dtsRetorno = objDB.SeleccionaDB(strSQL, "BodegaCompaniaAnden")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsRetorno

    End Function

    Private Function _SeleccionaBusca() As DataSet

        Dim objDB = TipoDB("strConnSQL")
        Dim dtsRetorno As DataSet
        Dim strSQL As String
        Dim strValorTexto As String
        Dim strValorNumero As String

        'Valores de búsqueda seguros para la consulta
        strValorTexto = Replace(ValorBusca & "", "'", "''")
        ' Val reads only a leading number, so "12abc" gives 12 and "abc" or an empty value gives
        ' 0. Invariant culture keeps the decimal point as a dot, so 2.5 is written as "2.5".
        strValorNumero = Val(ValorBusca & "").ToString(Globalization.CultureInfo.InvariantCulture)

        'Consulta de selección
        strSQL = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, C.Nombre AS NombreCompania,"
        strSQL += " BC.IDAnden, A.Nombre AS NombreAnden, Prioridad"
        strSQL += " FROM BodegaCompaniaAnden AS BC INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Anden AS A ON BC.IDBodega = A.IDBodega AND BC.IDAnden = A.IDAnden"
        strSQL += " WHERE 1 = 1"
        If IDCompania <> 0 Then
            strSQL += " AND BC.IDCompania = " & IDCompania.ToString
        End If
        ' Text fields use LIKE 'value%', a prefix match. Any CampoBusca not listed adds no filter
        ' at all, and the query still returns all rows allowed by the company filter.
        Select Case CampoBusca
            Case "IDBodega"
                strSQL += " AND BC.IDBodega= " & strValorNumero
            Case "Bodega"
                strSQL += " AND B.Nombre LIKE '" & strValorTexto & "%'"
            Case "IDCompania"
                strSQL += " AND BC.IDCompania= " & strValorNumero
            Case "Compania"
                strSQL += " AND C.Nombre LIKE '" & strValorTexto & "%'"
            Case "IDAnden"
                strSQL += " AND BC.IDAnden= " & strValorNumero
            Case "Anden"
                strSQL += " AND A.Nombre LIKE '" & strValorTexto & "%'"
            Case "Prioridad"
                strSQL += " AND Prioridad= " & strValorNumero
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Or Not _OrdenValido() Then
            strSQL += " ORDER BY BC.IDBodega, BC.IDCompania, BC.IDAnden"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        dtsRetorno = objDB.SeleccionaDB(strSQL, "BodegaCompaniaAnden")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsRetorno

    End Function

    ''' <summary>
    ''' Loads the first row found for the current key into the properties, including the read-only
    ''' names, which are set through their fields. An empty result is reported as an error naming
    ''' the key. If the query itself failed, dtbRetorno is never assigned, which is why its release
    ''' is guarded by a Nothing check.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim dtsRetorno As DataSet
        Dim dtbRetorno As DataTable

        'Solicita la selección
        dtsRetorno = _SeleccionaLlave()
        If Not (_Err) Then
            dtbRetorno = dtsRetorno.Tables(0)
            If dtbRetorno.Rows.Count > 0 Then
                'Asignación de valores
                IDBodega = dtbRetorno.Rows(0)("IDBodega")
                _NombreBodega = dtbRetorno.Rows(0)("NombreBodega")
                IDCompania = dtbRetorno.Rows(0)("IDCompania")
                _NombreCompania = dtbRetorno.Rows(0)("NombreCompania")
                IDAnden = dtbRetorno.Rows(0)("IDAnden")
                _NombreAnden = dtbRetorno.Rows(0)("NombreAnden")
                Prioridad = dtbRetorno.Rows(0)("Prioridad")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad BodegaCompaniaAnden" & _
                     " para el IBodega " & IDBodega.ToString & " y IDCompania " & IDCompania.ToString & " y IDAnden " & IDAnden.ToString
            End If
        End If
        'Libera los objetos
        If Not dtsRetorno Is Nothing Then
            dtsRetorno.Dispose()
            dtsRetorno = Nothing
        End If
        If Not dtbRetorno Is Nothing Then
            dtbRetorno.Dispose()
            dtbRetorno = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Any number outside TipoBusqueda leaves strRetorno unset, so the caller gets Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Dim strRetorno As String

        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                strRetorno = "IDBodega"
            Case TipoBusqueda.Bodega
                strRetorno = "Bodega"
            Case TipoBusqueda.IDAnden
                strRetorno = "IDAnden"
            Case TipoBusqueda.Anden
                strRetorno = "Anden"
            Case TipoBusqueda.Prioridad
                strRetorno = "Prioridad"
        End Select

        Return strRetorno

    End Function

    ''' <summary>
    ''' After trimming, the direction must be ASC or DESC in any letter case. The field must be a
    ''' single identifier, optionally prefixed by one alias, e.g. "B.Nombre" passes but "Nombre, 1"
    ''' or "Nombre desc" fails. Only names that pass are spliced into ORDER BY.
    ''' </summary>
    Private Function _OrdenValido() As Boolean

        Dim strCampo As String = Trim(CampoOrdena & "")
        Dim strTipo As String = Trim(TipoOrdena & "").ToUpperInvariant()

        If strTipo <> "ASC" And strTipo <> "DESC" Then
            Return False
        End If

        Return Regex.IsMatch(strCampo, "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$")

    End Function

#End Region

#Region " Funciones y Procedimientos Publicos "

#Region "Generales"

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

    Public Function SeleccionaBusca() As DataSet

        SeleccionaBusca = _SeleccionaBusca()

    End Function

    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

#End Region

#Region "Combos"

    ''' <summary>
    ''' The comma list is passed to the inherited _ComboBusqueda; its order must stay in step with
    ''' TipoBusqueda for ComboSeleccion to map a chosen index back to the right field name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        Dim strLista As String

        strLista = "IDBodega,Bodega,IDAnden,Anden,Prioridad"
        _ComboBusqueda(strLista, ddlBusqueda)

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        ComboSeleccion = _ComboSeleccion(Seleccion)

    End Function

#End Region

#End Region

End Class
