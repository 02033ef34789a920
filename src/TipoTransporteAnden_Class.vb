' Reads and writes the table that links a transport type to a dock of a warehouse, keyed by the
' three integers IDTipoTransporte, IDBodega and IDAnden. Each operation builds a SQL string and
' runs it through the object returned by TipoDB("strConnSQL"). It then copies that object's Err
' and ErrorStr into _Err and _ErrorStr, so callers check _Err after every call. Once Comando has
' been assigned, every later statement runs through that command. SeleccionaProceso loads the
' names of the linked rows into the read-only name properties.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class TipoTransporteAnden_Class

  Inherits EntidadGenerica_Class

#Region "Inicio Clase"

#Region "Variables"

  Private _Comando As Object
  ''' <summary>
  ''' Becomes True the first time Comando is set and nothing here resets it, so the instance stays
  ''' in transaction mode for its whole life.
  ''' </summary>
  Private _EsTransaccion As Boolean = False

#Region "Propiedades de la Entidad"

  ''' <summary>
  ''' The three keys together identify one row. _SeleccionaBuscaGeneral treats a value of 0 as "no
  ''' filter" for that key.
  ''' </summary>
  Private _IDTipoTransporte As Integer
  Private _IDBodega As Integer
  Private _IDAnden As Integer

  'Tablas
  Private _NombreTipoTransporte As String
  Private _NombreBodega As String
  Private _NombreAnden As String


#End Region

#End Region

#Region "Propiedades"

  Public Property Comando() As Object
    Get
      Return _Comando
    End Get
    Set(ByVal value As Object)
      ' Setting the command also switches every later insert, delete and select onto it through
      ' _EsTransaccion.
      _Comando = value
      _EsTransaccion = True
    End Set
  End Property

#Region "Propiedades de Llave"

  Public Property IDTipoTransporte() As Integer
    Get
      Return Me._IDTipoTransporte
    End Get
    Set(ByVal value As Integer)
      Me._IDTipoTransporte = value
    End Set
  End Property

  Public Property IDBodega() As Integer
    Get
      Return Me._IDBodega
    End Get
    Set(ByVal value As Integer)
      Me._IDBodega = value
    End Set
  End Property

  Public Property IDAnden() As Integer
    Get
      Return Me._IDAnden
    End Get
    Set(ByVal value As Integer)
      Me._IDAnden = value
    End Set
  End Property

#End Region

#Region "Propiedades de Tablas Relacionadas"

  ''' <summary>
  ''' The three name properties are only filled by SeleccionaProceso. Until then they are Nothing.
  ''' </summary>
  Public ReadOnly Property NombreTipoTransporte() As String
    Get
      Return _NombreTipoTransporte
    End Get
  End Property

  Public ReadOnly Property NombreBodega() As String
    Get
      Return _NombreBodega
    End Get
  End Property

  Public ReadOnly Property NombreAnden() As String
    Get
      Return _NombreAnden
    End Get
  End Property


#End Region

#End Region

#Region "Metodos"

#Region "Operaciones de la entidad"

#Region "Procedimientos Privados"

  Private Sub _Agrega()

    Dim DB As Object = TipoDB("strConnSQL")

    Dim strSQL As String = "INSERT INTO TipoTransporteAnden(IDTipoTransporte, IDBodega, IDAnden)"
    ' The keys are Integers, so they are concatenated without quotes, for example "VALUES
    ' (2,5,1)".
    strSQL &= " VALUES (" & IDTipoTransporte.ToString & "," & IDBodega.ToString & "," & IDAnden.ToString & ")"

    If _EsTransaccion Then
      DB.EjecutaDB(strSQL, Comando)
    Else
      DB.EjecutaDB(strSQL)
    End If

    Me._Err = DB.Err
    Me._ErrorStr = DB.ErrorStr

  End Sub

  Private Sub _Elimina()

    Dim DB As Object = TipoDB("strConnSQL")

    Dim strSQL As String = "DELETE FROM TipoTransporteAnden"
    strSQL &= " WHERE IDTipoTransporte = " & IDTipoTransporte.ToString
    strSQL &= " AND IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDAnden = " & IDAnden.ToString

    If _EsTransaccion Then
      DB.EjecutaDB(strSQL, Comando)
    Else
      DB.EjecutaDB(strSQL)
    End If

    Me._Err = DB.Err
    Me._ErrorStr = DB.ErrorStr

  End Sub

  Private Function _Selecciona() As DataSet

    Dim DB As Object = TipoDB("strConnSQL")

    Dim strSQL As String = "SELECT TA.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TA.IDBodega, B.Nombre AS NombreBodega, TA.IDAnden, A.Nombre AS NombreAnden"
    strSQL &= " FROM TipoTransporteAnden AS TA INNER JOIN"
    strSQL &= " TipoTransporte AS TT ON TA.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
    strSQL &= " Bodega AS B ON TA.IDBodega = B.IDBodega INNER JOIN"
    ' The dock is joined on both IDBodega and IDAnden, so a dock number is only meaningful within
    ' its warehouse. Because these are inner joins, link rows without a matching type, warehouse
    ' or dock are left out.
    strSQL &= " Anden AS A ON TA.IDBodega = A.IDBodega AND TA.IDAnden = A.IDAnden"

    ' If either sort value is Nothing, or _OrdenValido rejects them, the key order is used.
    ' Otherwise the untrimmed values are appended as given. For example, "B.Nombre" with "desc"
    ' gives "ORDER BY B.Nombre desc".
    If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CStr(CampoOrdena), CStr(TipoOrdena)) Then
      strSQL &= " ORDER BY TA.IDTipoTransporte, TA.IDBodega, TA.IDAnden"
    Else
      strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
    End If

    Dim CtosCostos As DataSet

    If _EsTransaccion Then
      CtosCostos = DB.SeleccionaDB(strSQL, "TipoTransporteAnden", Comando)
    Else
      CtosCostos = DB.SeleccionaDB(strSQL, "TipoTransporteAnden")
    End If

    Me._Err = DB.Err
    Me._ErrorStr = DB.ErrorStr

    Return CtosCostos

  End Function

  Private Function _SeleccionaLlave() As DataSet

    Dim DB As Object = TipoDB("strConnSQL")

    Dim strSQL As String = "SELECT  TA.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TA.IDBodega, B.Nombre AS NombreBodega, TA.IDAnden, A.Nombre AS NombreAnden"
    strSQL &= " FROM TipoTransporteAnden AS TA INNER JOIN"
    strSQL &= " TipoTransporte AS TT ON TA.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
    strSQL &= " Bodega AS B ON TA.IDBodega = B.IDBodega INNER JOIN"
    strSQL &= " Anden AS A ON TA.IDBodega = A.IDBodega AND TA.IDAnden = A.IDAnden"

    strSQL &= " WHERE TA.IDTipoTransporte = " & IDTipoTransporte.ToString
    strSQL &= " AND TA.IDBodega = " & IDBodega.ToString
    strSQL &= " AND TA.IDAnden = " & IDAnden.ToString

    Dim CtoCosto As DataSet

    If _EsTransaccion Then
      CtoCosto = DB.SeleccionaDB(strSQL, "TipoTransporteAnden", Comando)
    Else
      CtoCosto = DB.SeleccionaDB(strSQL, "TipoTransporteAnden")
    End If

    Me._Err = DB.Err
    Me._ErrorStr = DB.ErrorStr

    Return CtoCosto

  End Function

  Private Function _SeleccionaBusca() As DataSet

    Dim DB As Object = TipoDB("strConnSQL")

    Dim strSQL As String = "SELECT  TA.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TA.IDBodega, B.Nombre AS NombreBodega, TA.IDAnden, A.Nombre AS NombreAnden"
    strSQL &= " FROM TipoTransporteAnden AS TA INNER JOIN"
    strSQL &= " TipoTransporte AS TT ON TA.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
    strSQL &= " Bodega AS B ON TA.IDBodega = B.IDBodega INNER JOIN"
    strSQL &= " Anden AS A ON TA.IDBodega = A.IDBodega AND TA.IDAnden = A.IDAnden"

    ' "1 = 1" lets each optional filter start with " AND" whether or not one is added.
    strSQL &= " WHERE 1 = 1"

    ' Any CampoBusca outside these six cases adds no filter, so every row is returned. The names
    ' match those produced by _ComboSeleccion.
    Select Case CampoBusca
      Case "IDTipoTransporte"
        ' Val reads only a leading number. "12abc" becomes 12, and a value with no leading digits
        ' becomes 0, which matches only key 0.
        strSQL &= " AND TA.IDTipoTransporte = " & Val(ValorBusca)
      Case "TipoTransporte"
        ' Text searches are prefix matches with single quotes doubled. For example, O'Ne becomes
        ' LIKE 'O''Ne%'.
        strSQL &= " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
      Case "IDBodega"
        strSQL &= " AND TA.IDBodega = " & Val(ValorBusca)
      Case "Bodega"
        strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
      Case "IDAnden"
        strSQL &= " AND TA.IDAnden = " & Val(ValorBusca)
      Case "Anden"
        strSQL &= " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
    End Select

    If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CStr(CampoOrdena), CStr(TipoOrdena)) Then
      strSQL &= " ORDER BY TA.IDTipoTransporte, TA.IDBodega, TA.IDAnden"
    Else
      strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
    End If

    Dim CtoCosto As DataSet

    If _EsTransaccion Then
      CtoCosto = DB.SeleccionaDB(strSQL, "TipoTransporteAnden", Comando)
    Else
      CtoCosto = DB.SeleccionaDB(strSQL, "TipoTransporteAnden")
    End If

    Me._Err = DB.Err
    Me._ErrorStr = DB.ErrorStr

    Return CtoCosto

  End Function

  Private Function _SeleccionaBuscaGeneral() As DataSet

    Dim DB As Object = TipoDB("strConnSQL")

    Dim strSQL As String = "SELECT TA.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TA.IDBodega, B.Nombre AS NombreBodega, TA.IDAnden, A.Nombre AS NombreAnden"
    strSQL &= " FROM TipoTransporteAnden AS TA INNER JOIN"
    strSQL &= " TipoTransporte AS TT ON TA.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
    strSQL &= " Bodega AS B ON TA.IDBodega = B.IDBodega INNER JOIN"
    strSQL &= " Anden AS A ON TA.IDBodega = A.IDBodega AND TA.IDAnden = A.IDAnden"

    strSQL &= " WHERE  1=1"

    ' Comparing an Integer with Nothing compares it with 0. So with IDBodega = 3 and the other
    ' keys 0, only " AND TA.IDBodega = 3" is added.
    If Me.IDTipoTransporte <> Nothing Then
      strSQL &= " AND TA.IDTipoTransporte = " & Me.IDTipoTransporte.ToString
    End If

    If Me.IDBodega <> Nothing Then
      strSQL &= " AND TA.IDBodega = " & Me.IDBodega.ToString
    End If

    If Me.IDAnden <> Nothing Then
      strSQL &= " AND TA.IDAnden = " & Me.IDAnden.ToString
    End If

    If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CStr(CampoOrdena), CStr(TipoOrdena)) Then
      strSQL &= " ORDER BY TA.IDTipoTransporte, TA.IDBodega, TA.IDAnden"
    Else
      strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
    End If

    Dim CtoCosto As DataSet

    If _EsTransaccion Then
      CtoCosto = DB.SeleccionaDB(strSQL, "TipoTransporteAnden", Comando)
    Else
      CtoCosto = DB.SeleccionaDB(strSQL, "TipoTransporteAnden")
    End If

    Me._Err = DB.Err
    Me._ErrorStr = DB.ErrorStr

    Return CtoCosto

  End Function

  Private Sub _SeleccionaProceso()

    ' The selection uses the current key properties, so all three must be set before
    ' SeleccionaProceso is called.
    Dim dtsEntidad As DataSet = _SeleccionaLlave()

    Dim dttEntidad As DataTable

    With Me

      ' When the query failed, the row handling is skipped and _Err keeps the database error.
      If Not _Err Then

        dttEntidad = dtsEntidad.Tables(0)

        If dttEntidad.Rows.Count > 0 Then
          ' Only the first row is read; the full three-part key should match at most one link.
          IDTipoTransporte = dttEntidad.Rows(0).Item("IDTipoTransporte")
          _NombreTipoTransporte = dttEntidad.Rows(0).Item("NombreTipoTransporte")
          IDBodega = dttEntidad.Rows(0).Item("IDBodega")
          _NombreBodega = dttEntidad.Rows(0).Item("NombreBodega")
          IDAnden = dttEntidad.Rows(0).Item("IDAnden")
          _NombreAnden = dttEntidad.Rows(0).Item("NombreAnden")
        Else
          ' An empty result is reported through the same _Err and _ErrorStr pair, with a message
          ' that lists the three keys that were searched.
          _Err = True
          _ErrorStr = "Falta información en la entidad TipoTransporteAnden para el IDTipoTransporte " &
               IDTipoTransporte.ToString & " IDBodega " & IDBodega.ToString & " IDAnden " &
              IDAnden.ToString
        End If

      End If

    End With

    If Not dtsEntidad Is Nothing Then
      dtsEntidad.Dispose()
      dtsEntidad = Nothing
    End If

    ' dttEntidad stays Nothing when the query failed, so this check only disposes a table that was
    ' actually read.
    If Not dttEntidad Is Nothing Then
      dttEntidad.Dispose()
      dttEntidad = Nothing
    End If

  End Sub

  ''' <summary>
  ''' Maps a position in the search list to the field name that _SeleccionaBusca expects. For
  ''' example, 3 gives "Bodega". Any value outside 0 to 5 reaches the end without a Return and gives
  ''' Nothing.
  ''' </summary>
  Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
    Select Case Seleccion
      Case 0
        Return "IDTipoTransporte"
      Case 1
        Return "TipoTransporte"
      Case 2
        Return "IDBodega"
      Case 3
        Return "Bodega"
      Case 4
        Return "IDAnden"
      Case 5
        Return "Anden"
    End Select
  End Function

  ''' <summary>
  ''' Accepts the direction only if it is ASC or DESC after trimming, in any letter case. The column
  ''' must be non-empty and use only letters, digits, "_", ".", "[" and "]". So "TA.IDAnden" passes,
  ''' while a space, comma or semicolon inside the name fails.
  ''' </summary>
  Private Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
    Dim Direccion As String = Tipo.Trim().ToUpperInvariant()
    If Direccion <> "ASC" AndAlso Direccion <> "DESC" Then Return False
    Dim Columna As String = Campo.Trim()
    If Columna.Length = 0 Then Return False
    For Each c As Char In Columna
      If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c OrElse c = "["c OrElse c = "]"c) Then Return False
    Next
    Return True
  End Function

#End Region

#Region "Procedimientos Públicos"

  Public Sub Agrega()
    _Agrega()
  End Sub

  Public Sub Elimina()
    _Elimina()
  End Sub

  Public Function Selecciona() As DataSet
    Return _Selecciona()
  End Function

  Public Function SeleccionaLlave() As DataSet
    Return _SeleccionaLlave()
  End Function

  Public Function SeleccionaBusca() As DataSet
    Return _SeleccionaBusca
  End Function

  Public Sub SeleccionaProceso()
    _SeleccionaProceso()
  End Sub

  ''' <summary>
  ''' The comma-separated names are in the same order as the indices of _ComboSeleccion, so a
  ''' position chosen in the list maps back to the right search field.
  ''' </summary>
  Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
    _ComboBusqueda("IDTipoTransporte, TipoTransporte, IDBodega, Bodega, IDAnden, Anden", ddlBusqueda)
  End Sub

  Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
    Return _ComboSeleccion(Seleccion)
  End Function

#End Region

#End Region

#End Region

#End Region

#Region "Fin Clase"

#Region "Enumeraciones"

  ''' <summary>
  ''' The member order matches the indices 0 to 5 used by _ComboSeleccion and the list given to
  ''' _ComboBusqueda.
  ''' </summary>
  Private Enum TipoBusqueda
    IDTipoTransporte
    TipoTransporte
    IDBodega
    Bodega
    IDAnden
    Anden
  End Enum

#End Region

#End Region

End Class
