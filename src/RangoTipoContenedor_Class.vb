' Reads and writes rows of the RangoTipoContenedor table, each keyed by warehouse, company,
' container type, nave, area, sector, pasillo, lado and four position bounds, with Prioridad as
' the only non-key column. Each public method calls a private one that builds SQL text from the
' current property values and runs it through the late-bound object returned by
' TipoDB("strConnSQL"). That object's Err and ErrorStr are then copied into inherited fields, so
' callers check Err after each call. Assigning Comando before calling a method routes every later
' statement through that command so it joins the caller's transaction. SeleccionaProceso reads a
' row by its full key and copies it back into the properties, including the read-only Nombre
' values from the joined lookup tables.
Option Strict Off
Option Explicit On

Public Class RangoTipoContenedor_Class
    Inherits EntidadGenerica_Class
#Region " Variables "
    ''' <summary>
    ''' Command shared with an open transaction; it is passed as the last argument to every
    ''' EjecutaDB and SeleccionaDB call once _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True on any assignment to Comando, even Nothing, and no code in this class resets
    ''' it, so an instance that has joined a transaction stays in transaction mode.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
#End Region


#Region " Tablas y Vistas "
    '
    ' No Aplica Tablas
    '
#End Region

#Region " Campos "
    ''' <summary>
    ''' This ID and the other ID fields, together with the four position bounds, form the
    ''' twelve-column key that Elimina, Modifica and SeleccionaLlave match exactly.
    ''' </summary>
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _IDTipoContenedor As Integer
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    ''' <summary>
    ''' The only string key; every statement wraps it in quotes and doubles any embedded single
    ''' quote, so "A'1" becomes 'A''1'.
    ''' </summary>
    Private _IDPasillo As String
    Private _IDLado As Integer
    ''' <summary>
    ''' The four position bounds are stored and compared exactly as given; nothing here checks that
    ''' a start value is below its end value.
    ''' </summary>
    Private _PosXI As Integer
    Private _PosXF As Integer
    Private _PosYI As Integer
    Private _PosYF As Integer
    Private _Prioridad As Integer
#End Region

#Region " Campos Agregados "
    ''' <summary>
    ''' The Nombre fields are filled only by SeleccionaProceso from the joined lookup tables;
    ''' changing an ID property does not refresh them.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoContenedor As String
    Private _NombreNave As String
    Private _NombreArea As String
    Private _NombreSector As String
    Private _NombrePasillo As String
#End Region

#Region " Propiedades Transaccion "
    ' Propiedad  : Comando
    ' Tipo       : Public
    ' Finalidad  : La propiedad Comando y su variable correspondiente sirven para poder hacer 
    '              Transacciones.  En estos métodos se agrego un parámetro "Comando" y este se asigne
    '              a la propiedad Comando de la clase que se quiere hacer transacciones, por ejemplo:
    '              'inicio del código
    '              Dim oTrx as New Transacciones_Class()
    '              Dim oClasex as New Clasex_Class()
    '              Dim oClasey as New Clasey_Class()
    '              oTrx.AbreConexion()
    '              oTrx.BeginTrans()
    '              oClasex.Comando = oTrx.Comando ' Esta  lectura de la propiedad Comando y su asignación a otro objeto
    '              'hace que el objeto oClasex a ser parte de la transacción
    '              oClasex.Agrega() 'Nuevo método para agegar
    '              oClasey.Comando = oTrx.Comando ' Esta  lectura de la propiedad Comando y su asignación a otro objeto
    '              'hace que el objeto oClasey a ser parte de la transacción
    '              oClasey.Agrega(95) 'Nuevo método para agregar
    '              oTrx.CommitTrans()
    '
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Setting the flag here is what makes the Agrega, Elimina, Modifica and Selecciona
            ' methods use the shared command instead of their own connection.
            _EsTransaccion = True
        End Set
    End Property
#End Region

#Region " Propiedades Encapsulamiento "
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Public Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
        Set(ByVal Value As Integer)
            _IDNave = Value
        End Set
    End Property
    Public Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
        Set(ByVal Value As Integer)
            _IDArea = Value
        End Set
    End Property
    Public Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
        Set(ByVal Value As Integer)
            _IDSector = Value
        End Set
    End Property
    Public Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
        Set(ByVal Value As String)
            _IDPasillo = Value
        End Set
    End Property
    Public Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
        Set(ByVal Value As Integer)
            _IDLado = Value
        End Set
    End Property
    Public Property PosXI() As Integer
        Get
            Return _PosXI
        End Get
        Set(ByVal Value As Integer)
            _PosXI = Value
        End Set
    End Property
    Public Property PosXF() As Integer
        Get
            Return _PosXF
        End Get
        Set(ByVal Value As Integer)
            _PosXF = Value
        End Set
    End Property
    Public Property PosYI() As Integer
        Get
            Return _PosYI
        End Get
        Set(ByVal Value As Integer)
            _PosYI = Value
        End Set
    End Property
    Public Property PosYF() As Integer
        Get
            Return _PosYF
        End Get
        Set(ByVal Value As Integer)
            _PosYF = Value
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
#End Region

#Region " Propiedades Encapsulamiento Agregados "

    ''' <summary>
    ''' Read-only because these values come from the lookup tables and are not columns of
    ''' RangoTipoContenedor itself.
    ''' </summary>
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
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
    Public ReadOnly Property NombreNave() As String
        Get
            Return _NombreNave
        End Get
    End Property
    Public ReadOnly Property NombreArea() As String
        Get
            Return _NombreArea
        End Get
    End Property
    Public ReadOnly Property NombreSector() As String
        Get
            Return _NombreSector
        End Get
    End Property
    Public ReadOnly Property NombrePasillo() As String
        Get
            Return _NombrePasillo
        End Get
    End Property

#End Region

#Region " Metodos Generador "

#Region " Agrega "
    Private Sub _Agrega()

        ' Each method asks TipoDB for its own object and uses it late-bound, which Option Strict
        ' Off permits.
        Dim GLL As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Example: IDs 1 through 6, IDPasillo "A'1", IDLado 1, PosXI 0, PosXF 10, PosYI 0, PosYF 5
        ' and Prioridad 7 produce VALUES (1,2,3,4,5,6,'A''1',1,0,10,0,5,7).
        strSQL = "INSERT INTO RangoTipoContenedor(IDBodega, IDCompania, IDTipoContenedor," _
                & " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" _
                & " VALUES (" & IDBodega.ToString & "," & IDCompania.ToString & "," _
                & IDTipoContenedor.ToString & "," & IDNave.ToString & "," & IDArea.ToString _
                & "," & IDSector.ToString & ",'" & Replace(IDPasillo, "'", "''") & "'," & IDLado.ToString & "," _
                & PosXI.ToString & "," & PosXF.ToString & "," & PosYI.ToString & "," _
                & PosYF.ToString & "," & Prioridad.ToString & ")"


        If _EsTransaccion Then
            GLL.EjecutaDB(strSQL, Comando)
        Else
            GLL.EjecutaDB(strSQL)
        End If

        ' Results are reported through Err and ErrorStr rather than through a return value, so the
        ' caller reads them after Agrega returns.
        _Err = GLL.Err
        _ErrorStr = GLL.ErrorStr

    End Sub
#End Region

#Region " Elimina "
    Private Sub _Elimina()

        Dim GLL As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Only rows that match all twelve key columns are deleted; Prioridad is not compared, so
        ' the current Prioridad value has no effect here.
        strSQL = "DELETE FROM RangoTipoContenedor"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        strSQL &= " AND IDNave = " & IDNave.ToString
        strSQL &= " AND IDArea = " & IDArea.ToString
        strSQL &= " AND IDSector = " & IDSector.ToString
        strSQL &= " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND IDLado = " & IDLado.ToString
        strSQL &= " AND PosXI = " & PosXI.ToString
        strSQL &= " AND PosXF = " & PosXF.ToString
        strSQL &= " AND PosYI = " & PosYI.ToString
        strSQL &= " AND PosYF = " & PosYF.ToString

        If _EsTransaccion Then
            GLL.EjecutaDB(strSQL, Comando)
        Else
            GLL.EjecutaDB(strSQL)
        End If

        _Err = GLL.Err
        _ErrorStr = GLL.ErrorStr

    End Sub
#End Region

#Region " Modifica "
    Private Sub _Modifica()

        Dim GLL As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE RangoTipoContenedor"
        ' Modifica can change only Prioridad; the other columns are used solely to find the row,
        ' so a key change takes an Elimina followed by an Agrega.
        strSQL &= " SET Prioridad = " & Prioridad.ToString
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        strSQL &= " AND IDNave = " & IDNave.ToString
        strSQL &= " AND IDArea = " & IDArea.ToString
        strSQL &= " AND IDSector = " & IDSector.ToString
        strSQL &= " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND IDLado = " & IDLado.ToString
        strSQL &= " AND PosXI = " & PosXI.ToString
        strSQL &= " AND PosXF = " & PosXF.ToString
        strSQL &= " AND PosYI = " & PosYI.ToString
        strSQL &= " AND PosYF = " & PosYF.ToString

        If _EsTransaccion Then
            GLL.EjecutaDB(strSQL, Comando)
        Else
            GLL.EjecutaDB(strSQL)
        End If

        _Err = GLL.Err
        _ErrorStr = GLL.ErrorStr

    End Sub
#End Region

#Region " Selecciona "
    Private Function _Selecciona() As DataSet

        Dim GLL As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim RSP As DataSet

        ' The inner joins drop any row whose IDs have no matching lookup row. Nave, Area, Sector
        ' and Pasillo are joined on composite keys that start with IDBodega.
        strSQL = "SELECT RTC.IDBodega, B.Nombre AS NombreBodega, RTC.IDCompania, C.Nombre AS NombreCompania," _
                & " RTC.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, " _
                & " RTC.IDNave, N.Nombre AS NombreNave, RTC.IDArea, A.Nombre AS NombreArea," _
                & " RTC.IDSector, S.Nombre AS NombreSector, RTC.IDPasillo, " _
                & " P.Nombre AS NombrePasillo, RTC.IDLado, RTC.PosXI, RTC.PosXF, RTC.PosYI, RTC.PosYF, RTC.Prioridad" _
                & " FROM RangoTipoContenedor AS RTC INNER JOIN" _
                & " Bodega AS B ON RTC.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON RTC.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoContenedor AS TC ON RTC.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN" _
                & " Nave AS N ON RTC.IDBodega = N.IDBodega AND RTC.IDNave = N.IDNave INNER JOIN" _
                & " Area AS A ON RTC.IDBodega = A.IDBodega AND RTC.IDNave = A.IDNave AND RTC.IDArea = A.IDArea INNER JOIN" _
                & " Sector AS S ON RTC.IDBodega = S.IDBodega AND RTC.IDNave = S.IDNave AND RTC.IDArea = S.IDArea AND RTC.IDSector = S.IDSector INNER JOIN" _
                & " Pasillo AS P ON RTC.IDBodega = P.IDBodega AND RTC.IDNave = P.IDNave AND RTC.IDArea = P.IDArea AND RTC.IDSector = P.IDSector AND " _
                & " RTC.IDPasillo = P.IDPasillo" _
                & " WHERE 1=1"

        ' An IDCompania of zero means no company filter, so every company's rows are returned.
        If IDCompania <> 0 Then
            strSQL &= " AND RTC.IDCompania = " & IDCompania.ToString
        End If

        ' The sort expression is checked before any query runs; if the check fails, the method
        ' returns Nothing with Err set and the database is not contacted.
        Dim Orden As String = _ExpresionOrdena()
        If Orden Is Nothing Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido para la entidad RangoTipoContenedor"
            Return Nothing
        End If
        strSQL &= " ORDER BY " & Orden

        If _EsTransaccion Then
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor", Comando)
        Else
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor")
        End If

        _Err = GLL.Err
        _ErrorStr = GLL.ErrorStr

        Return RSP

    End Function

    Private Function _ExpresionOrdena() As String
        ' Accepts a plain or bracketed name, optionally dotted and optionally followed by ASC or
        ' DESC. For example "RTC.IDNave DESC" and "[Prioridad]" match, while "IDNave;" does not.
        Dim Identificador As String = "(\[\w+\]|[A-Za-z_]\w*)(\.(\[\w+\]|[A-Za-z_]\w*))*(\s+(ASC|DESC))?"
        ' Concatenating with an empty literal turns a Nothing value into a string, so Trim cannot
        ' fail on it.
        Dim Campo As String = ("" & CampoOrdena).Trim()
        Dim Tipo As String = ("" & TipoOrdena).Trim()
        Dim Opciones As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase
        ' The whole Campo must be one or more identifiers separated by commas, so a blank
        ' CampoOrdena fails this check and makes Selecciona and SeleccionaBusca return Nothing.
        If Not System.Text.RegularExpressions.Regex.IsMatch(Campo, "^" & Identificador & "(\s*,\s*" & Identificador & ")*$", Opciones) Then
            Return Nothing
        End If
        ' Tipo may be blank, ASC or DESC in any letter case; for example Campo "IDNave" with Tipo
        ' "desc" yields "IDNave desc".
        If Not System.Text.RegularExpressions.Regex.IsMatch(Tipo, "^(ASC|DESC)?$", Opciones) Then
            Return Nothing
        End If
        Return Campo & " " & Tipo
    End Function
#End Region

#Region " SeleccionaLlave "
    ''' <summary>
    ''' Uses the same joins and columns as Selecciona, but filters on the full key instead of the
    ''' company and adds no ORDER BY.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim GLL As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim RSP As DataSet

        strSQL = "SELECT RTC.IDBodega, B.Nombre AS NombreBodega, RTC.IDCompania, C.Nombre AS NombreCompania, RTC.IDTipoContenedor"
        strSQL &= " ,TC.Nombre AS NombreTipoContenedor,RTC.IDNave, N.Nombre AS NombreNave, RTC.IDArea, A.Nombre AS NombreArea"
        strSQL &= " , RTC.IDSector, S.Nombre AS NombreSector, RTC.IDPasillo, " _
                & " P.Nombre AS NombrePasillo, RTC.IDLado, RTC.PosXI, RTC.PosXF, RTC.PosYI, RTC.PosYF, RTC.Prioridad" _
                & " FROM RangoTipoContenedor AS RTC INNER JOIN" _
                & " Bodega AS B ON RTC.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON RTC.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoContenedor AS TC ON RTC.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN" _
                & " Nave AS N ON RTC.IDBodega = N.IDBodega AND RTC.IDNave = N.IDNave INNER JOIN" _
                & " Area AS A ON RTC.IDBodega = A.IDBodega AND RTC.IDNave = A.IDNave AND RTC.IDArea = A.IDArea INNER JOIN" _
                & " Sector AS S ON RTC.IDBodega = S.IDBodega AND RTC.IDNave = S.IDNave AND RTC.IDArea = S.IDArea AND RTC.IDSector = S.IDSector INNER JOIN" _
                & " Pasillo AS P ON RTC.IDBodega = P.IDBodega AND RTC.IDNave = P.IDNave AND RTC.IDArea = P.IDArea AND RTC.IDSector = P.IDSector AND " _
                & " RTC.IDPasillo = P.IDPasillo"

        ' All twelve key values are always included in the filter, so a zero property matches only
        ' rows that store zero, unlike the optional filters in Selecciona.
        strSQL &= " WHERE RTC.IDBodega = " & IDBodega.ToString
        strSQL &= " AND RTC.IDCompania = " & IDCompania.ToString
        strSQL &= " AND RTC.IDTipoContenedor = " & IDTipoContenedor.ToString
        strSQL &= " AND RTC.IDNave = " & IDNave.ToString
        strSQL &= " AND RTC.IDArea = " & IDArea.ToString
        strSQL &= " AND RTC.IDSector = " & IDSector.ToString
        strSQL &= " AND RTC.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND RTC.IDLado = " & IDLado.ToString
        strSQL &= " AND RTC.PosXI = " & PosXI.ToString
        strSQL &= " AND RTC.PosXF = " & PosXF.ToString
        strSQL &= " AND RTC.PosYI = " & PosYI.ToString
        strSQL &= " AND RTC.PosYF = " & PosYF.ToString

        If _EsTransaccion Then
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor", Comando)
        Else
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor")
        End If

        _Err = GLL.Err
        _ErrorStr = GLL.ErrorStr

        Return RSP

    End Function
#End Region

#Region " SeleccionaBusca "
    ''' <summary>
    ''' The members take the values 0 to 3 in this order, which is the order of the names that
    ''' ComboBusqueda passes on and the order _ComboSeleccion maps back.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoContenedor
        TipoContenedor
    End Enum

    Private Function _SeleccionaBusca() As DataSet

        Dim GLL As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim RSP As DataSet

        strSQL = "SELECT RTC.IDBodega, B.Nombre AS NombreBodega, RTC.IDCompania, C.Nombre AS NombreCompania, RTC.IDTipoContenedor," _
                & " TC.Nombre AS NombreTipoContenedor, RTC.IDNave, N.Nombre AS NombreNave, RTC.IDArea, A.Nombre AS NombreArea," _
                & " RTC.IDSector, S.Nombre AS NombreSector, RTC.IDPasillo, " _
                & " P.Nombre AS NombrePasillo, RTC.IDLado, RTC.PosXI, RTC.PosXF, RTC.PosYI, RTC.PosYF, RTC.Prioridad" _
                & " FROM RangoTipoContenedor AS RTC INNER JOIN" _
                & " Bodega AS B ON RTC.IDBodega = B.IDBodega INNER JOIN" _
                & " Compania AS C ON RTC.IDCompania = C.IDCompania INNER JOIN" _
                & " TipoContenedor AS TC ON RTC.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN" _
                & " Nave AS N ON RTC.IDBodega = N.IDBodega AND RTC.IDNave = N.IDNave INNER JOIN" _
                & " Area AS A ON RTC.IDBodega = A.IDBodega AND RTC.IDNave = A.IDNave AND RTC.IDArea = A.IDArea INNER JOIN" _
                & " Sector AS S ON RTC.IDBodega = S.IDBodega AND RTC.IDNave = S.IDNave AND RTC.IDArea = S.IDArea AND RTC.IDSector = S.IDSector INNER JOIN" _
                & " Pasillo AS P ON RTC.IDBodega = P.IDBodega AND RTC.IDNave = P.IDNave AND RTC.IDArea = P.IDArea AND RTC.IDSector = P.IDSector AND " _
                & " RTC.IDPasillo = P.IDPasillo" _
                & " WHERE 1=1"

        If IDCompania <> 0 Then
            strSQL &= " AND RTC.IDCompania = " & IDCompania.ToString
        End If

        ' ID searches use Val, so "12abc" filters on 12 and text with no leading digits filters on
        ' 0. Name searches are prefix LIKE matches, so "Cen" finds names that start with "Cen". An
        ' unrecognised CampoBusca adds no filter.
        Select Case CampoBusca
            Case "IDBodega"
                strSQL &= " AND RTC.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDCompania"
                strSQL &= " AND RTC.IDCompania = " & Val(ValorBusca)
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoContenedor"
                strSQL &= " AND RTC.IDTipoContenedor = " & Val(ValorBusca)
            Case "TipoContenedor"
                strSQL &= " AND TC.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' The sort expression is checked only after the search filter has been built; an invalid
        ' sort still returns Nothing with Err set.
        Dim Orden As String = _ExpresionOrdena()
        If Orden Is Nothing Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido para la entidad RangoTipoContenedor"
            Return Nothing
        End If
        strSQL &= " ORDER BY " & Orden

        If _EsTransaccion Then
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor", Comando)
        Else
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor")
        End If

        _Err = GLL.Err
        _ErrorStr = GLL.ErrorStr

        Return RSP

    End Function
#End Region

#Region " SeleccionaProceso "
    Private Sub _SeleccionaProceso()

        Dim RSP As DataSet
        Dim DTA As DataTable

        ' Depends on _SeleccionaLlave having set _Err before the code below reads Tables(0).
        RSP = _SeleccionaLlave()

        If Not _Err Then
            DTA = RSP.Tables(0)
            If DTA.Rows.Count > 0 Then
                ' Only the first returned row is used. The ID properties are set through their
                ' setters, while the Nombre fields are written directly because they have no
                ' setters.
                IDBodega = DTA.Rows(0)("IDBodega")
                _NombreBodega = DTA.Rows(0)("NombreBodega")
                IDCompania = DTA.Rows(0)("IDCompania")
                _NombreCompania = DTA.Rows(0)("NombreCompania")
                IDTipoContenedor = DTA.Rows(0)("IDTipoContenedor")
                _NombreTipoContenedor = DTA.Rows(0)("NombreTipoContenedor")
                IDNave = DTA.Rows(0)("IDNave")
                _NombreNave = DTA.Rows(0)("NombreNave")
                IDArea = DTA.Rows(0)("IDArea")
                _NombreArea = DTA.Rows(0)("NombreArea")
                IDSector = DTA.Rows(0)("IDSector")
                _NombreSector = DTA.Rows(0)("NombreSector")
                IDPasillo = DTA.Rows(0)("IDPasillo")
                _NombrePasillo = DTA.Rows(0)("NombrePasillo")
                IDLado = DTA.Rows(0)("IDLado")
                PosXI = DTA.Rows(0)("PosXI")
                PosXF = DTA.Rows(0)("PosXF")
                PosYI = DTA.Rows(0)("PosYI")
                PosYF = DTA.Rows(0)("PosYF")
                Prioridad = DTA.Rows(0)("Prioridad")
            Else
                ' When no row matches, the properties keep their earlier values and the Nombre
                ' fields are left unchanged. The message lists all twelve key values so the
                ' failing lookup can be identified.
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoTipoContenedor para el IDBodega " & IDBodega.ToString _
                & " IDCompania " & IDCompania.ToString _
                & " IDTipoContenedor " & IDTipoContenedor.ToString _
                & " IDNave " & IDNave.ToString _
                & " IDArea " & IDArea.ToString _
                & " IDSector " & IDSector.ToString _
                & " IDPasillo " & IDPasillo _
                & " IDLado " & IDLado.ToString _
                & " PosXI " & PosXI.ToString _
                & " PosXF " & PosXF.ToString _
                & " PosYI " & PosYI.ToString _
                & " PosYF " & PosYF.ToString
            End If
        End If
        ' The DataSet and table are released here; the values already copied into the fields do
        ' not depend on them.
        If Not RSP Is Nothing Then
            RSP.Dispose()
            RSP = Nothing
        End If
        If Not DTA Is Nothing Then
            DTA.Dispose()
            DTA = Nothing
        End If
    End Sub
#End Region

#Region " Selecciona Busca General "
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim GLL As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim RSP As DataSet

        ' No lookup tables are joined here, so the result has no Nombre columns and keeps rows
        ' even when their IDs have no lookup entry.
        strSQL = "SELECT IDBodega, IDCompania, IDTipoContenedor," _
                & " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad" _
                & " FROM RangoTipoContenedor" _
                & " WHERE 1 = 1"

        ' Each of the three filters is skipped when its value is zero; for example IDBodega 1 with
        ' the others 0 adds only "AND IDBodega = 1".
        If IDBodega <> 0 Then
            strSQL &= " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND IDCompania = " & IDCompania.ToString
        End If
        If IDTipoContenedor <> 0 Then
            strSQL &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        ' If either CampoOrdena or TipoOrdena is Nothing, a fixed order over every column is used
        ' instead; only when both are set is the caller's order checked and applied.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDBodega, IDCompania, IDTipoContenedor, IDNave, IDArea, IDSector," _
                      & " IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad"
        Else
            Dim Orden As String = _ExpresionOrdena()
            If Orden Is Nothing Then
                _Err = True
                _ErrorStr = "Criterio de ordenamiento no válido para la entidad RangoTipoContenedor"
                Return Nothing
            End If
            strSQL &= " ORDER BY " & Orden
        End If

        If _EsTransaccion Then
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor", Comando)
        Else
            RSP = GLL.SeleccionaDB(strSQL, "RangoTipoContenedor")
        End If

        _Err = GLL.Err
        _ErrorStr = GLL.ErrorStr

        Return RSP

    End Function
#End Region

#Region " Combos de Selecion "

    ''' <summary>
    ''' Converts an index to the matching TipoBusqueda name, so 0 gives "IDBodega" and 3 gives
    ''' "TipoContenedor"; any other value matches no Case and leaves the result Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                _ComboSeleccion = TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega
                _ComboSeleccion = TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDTipoContenedor
                _ComboSeleccion = TipoBusqueda.IDTipoContenedor.ToString
            Case TipoBusqueda.TipoContenedor
                _ComboSeleccion = TipoBusqueda.TipoContenedor.ToString
        End Select

    End Function

#End Region

#End Region

#Region " Metodos "

    ''' <summary>
    ''' The public methods only forward to the private ones, so all behaviour, including the
    ''' transaction choice and error reporting, lives in the private versions.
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

    ''' <summary>
    ''' Returns nothing to the caller; the outcome is visible through the updated properties and
    ''' through Err.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Passes the four search names, in TipoBusqueda order, to the inherited _ComboBusqueda
    ''' together with the caller's control, which is taken ByRef.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDTipoContenedor, TipoContenedor", ddlBusqueda)
    End Sub
    ''' <summary>
    ''' The returned names are the same strings as the Case labels in _SeleccionaBusca, so they can
    ''' be used as the CampoBusca value for SeleccionaBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
#End Region

End Class
