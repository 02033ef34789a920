' Maps one row of the PDF table onto properties, joining TipoPDF, Bodega and Compania to get their
' names, and builds SQL text for insert, update, delete, key lookup, ordered listing and filtered
' search. Each operation gets a connection object from TipoDB("strConnSQL") and runs its statement
' through late-bound calls. It then copies the connection's Err and ErrorStr into _Err and
' _ErrorStr, so callers check Err after every call. Set IDPDF before Elimina, SeleccionaLlave,
' SeleccionaProceso or CargaComboDBDetalles, and set all properties before Agrega or Modifica.
' Option Strict Off is what lets the Object-typed connection calls bind at run time and lets row
' values convert implicitly into the typed properties.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient

Public Class PDF1_Class
    Inherits ImagenGenerica_Class
    ''' <summary>
    ''' Row key used in every WHERE clause; Agrega inserts it as given, so the caller must supply it
    ''' because nothing here generates it.
    ''' </summary>
    Private _IDPDF As Integer
    Private _Nombre As String
    ''' <summary>
    ''' CopiasCartaX, CopiasCartaY and LineasDetalle are written as NULL when zero, and a NULL
    ''' column is read back as zero.
    ''' </summary>
    Private _CopiasCartaX As Integer
    Private _CopiasCartaY As Integer
    Private _LineasDetalle As Integer
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    ''' <summary>
    ''' Stored as text; Nothing or an empty string is written as NULL, otherwise quoted with
    ''' apostrophes doubled.
    ''' </summary>
    Private _Consulta As String
    Private _IDTipoPDF As Integer
    ''' <summary>
    ''' The three Nombre* fields are filled only by _SeleccionaProceso from the joined tables;
    ''' Agrega and Modifica never write them.
    ''' </summary>
    Private _NombreTipoPDF As String
    Private _NombreCompania As String
    Private _NombreBodega As String
    ''' <summary>
    ''' Comma-separated list that _CargaComboDBDetalles splits into dropdown items.
    ''' </summary>
    Private _Campos As String

    ''' <summary>
    ''' Values are the positions of the column names in the list that ComboBusqueda passes to
    ''' _ComboBusqueda, and _ComboSeleccion turns a position back into that name.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDPDF = 0
        Nombre = 1
        IDTipoPDF = 2
        IDBodega = 3
        IDCompania = 4
    End Enum

    Public Property IDPDF() As Integer
        Get
            IDPDF=_IDPDF
        end Get
        Set(ByVal Value As Integer)
           _IDPDF = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Nombre=_Nombre
        end Get
        Set(ByVal Value As String)
           _Nombre = Value
        End Set
    End Property

    Public Property IDBodega() As Integer
        Get
            IDBodega=_IDBodega
        end Get
        Set(ByVal Value As Integer)
           _IDBodega = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the Integer field as a String, converting implicitly both ways: setting "3" stores
    ''' 3, and reading it returns "3".
    ''' </summary>
    Public Property IDCompania() As String
        Get
            IDCompania=_IDCompania
        end Get
        Set(ByVal Value As String)
           _IDCompania = Value
        End Set
    End Property

    Public Property Consulta() As String
        Get
            Consulta=_Consulta
        end Get
        Set(ByVal Value As String)
           _Consulta = Value
        End Set
    End Property

    Public Property LineasDetalle() As Integer
        Get
            LineasDetalle=_LineasDetalle
        end Get
        Set(ByVal Value As Integer)
           _LineasDetalle = Value
        End Set
    End Property

    Public Property CopiasCartaX() As Integer
        Get
            CopiasCartaX=_CopiasCartaX
        end Get
        Set(ByVal Value As Integer)
           _CopiasCartaX = Value
        End Set
    End Property

    Public Property CopiasCartaY() As Integer
        Get
            CopiasCartaY=_CopiasCartaY
        end Get
        Set(ByVal Value As Integer)
           _CopiasCartaY = Value
        End Set
    End Property

    Public Property IDTipoPDF() As Integer
        Get
            IDTipoPDF=_IDTipoPDF
        end Get
        Set(ByVal Value As Integer)
           _IDTipoPDF = Value
        End Set
    End Property

    Public Property NombreTipoPDF() As String
        Get
            NombreTipoPDF=_NombreTipoPDF
        end Get
        Set(ByVal Value As String)
           _NombreTipoPDF = Value
        End Set
    End Property

    Public Property NombreBodega() As String
        Get
            NombreBodega=_NombreBodega
        end Get
        Set(ByVal Value As String)
           _NombreBodega = Value
        End Set
    End Property

    Public Property NombreCompania() As String
        Get
            NombreCompania=_NombreCompania
        end Get
        Set(ByVal Value As String)
           _NombreCompania = Value
        End Set
    End Property

    Public Property Campos() As String
        Get
            Campos=_Campos
        end Get
        Set(ByVal Value As String)
           _Campos = Value
        End Set
    End Property

    Private Sub _Agrega()
        dim strsql as string
        Dim objConexionDB As Object

        ' TipoDB returns an Object, so EjecutaDB, Err and ErrorStr are resolved at run time.
        objConexionDB=TipoDB("strConnSQL")
        strsql="INSERT INTO PDF(IDPDF, Nombre,IDTipoPDF,CopiasCartaX,CopiasCartaY, IDBodega,IDCompania,LineasDetalle,Consulta,Campos)"
        ' Nombre is always quoted with apostrophes doubled; for example, O'Neil becomes 'O''Neil'.
        strsql=strsql & " VALUES (" & IDPDF.toString & ",'" & Replace(Nombre, "'", "''") & "',"
        ' Zero means "no value": IDTipoPDF 0 inserts NULL, while 4 inserts 4.
        strsql=strsql & iif(IDTipoPDF = 0, "NULL", IDTipoPDF.ToString) & ","
        strsql=strsql & iif(CopiasCartaX = 0, "NULL", CopiasCartaX.ToString) & ","
        strsql=strsql & iif(CopiasCartaY = 0, "NULL", CopiasCartaY.ToString) & ","
        strsql=strsql & iif(IDBodega = 0, "NULL", IDBodega.ToString) & ","
        ' Tests the Integer field rather than the String property so the comparison is numeric.
        strsql=strsql & iif(_IDCompania = 0, "NULL", IDCompania.ToString) & ","
        strsql=strsql & iif(LineasDetalle = 0, "NULL", LineasDetalle.ToString) & ","
        ' In VB string comparison, an empty string equals Nothing, so both "" and Nothing insert
        ' NULL.
        strsql=strsql & iif(Consulta = Nothing, "NULL", "'" & Replace(Consulta, "'", "''") & "'") & ","
        strsql=strsql & iif(Campos = Nothing, "NULL", "'" & Replace(Campos, "'", "''") & "'") & ")"

        objConexionDB.EjecutaDB(strsql)

        ' Error state is copied from the connection so callers can read Err and ErrorStr after
        ' Agrega returns.
        _Err=objConexionDB.Err
        _ErrorStr=objConexionDB.ErrorStr

    End Sub

    Private Sub _Elimina()
        dim strsql as string
        Dim objConexionDB As Object

        objConexionDB=TipoDB("strConnSQL")
        strsql="DELETE FROM PDF"
        ' Removes only the row whose key equals the current IDPDF.
        strsql=strsql & " WHERE IDPDF = " & IDPDF.toString

        objConexionDB.EjecutaDB(strsql)

        _Err=objConexionDB.Err
        _ErrorStr=objConexionDB.ErrorStr
    End Sub

    Private Sub _Modifica()
        dim strsql as string
        Dim objConexionDB As Object

        objConexionDB=TipoDB("strConnSQL")

        strsql="UPDATE PDF"

        ' Nombre is never written as NULL; a Nothing Nombre concatenates as an empty quoted string
        ' ''.
        strsql=strsql & " SET Nombre = '" & Replace(Nombre, "'", "''") & "',"
        strsql=strsql & " IDTipoPDF = " & iif(IDTipoPDF = 0, "NULL", IDTipoPDF.ToString) & ","
        strsql=strsql & " CopiasCartaX = " & iif(CopiasCartaX = 0, "NULL", CopiasCartaX.ToString) & ","
        strsql=strsql & " CopiasCartaY = " & iif(CopiasCartaY = 0, "NULL", CopiasCartaY.ToString) & ","
        strsql=strsql & " IDBodega = " & iif(IDBodega = 0, "NULL", IDBodega.ToString) & ","
        strsql=strsql & " IDCompania = " & iif(_IDCompania = 0, "NULL", IDCompania.ToString) & ","
        strsql=strsql & " LineasDetalle = " & iif(LineasDetalle = 0, "NULL", LineasDetalle.ToString) & ","
        strsql=strsql & " Consulta = " & iif(Consulta = Nothing, "NULL", "'" & Replace(Consulta, "'", "''") & "'") & ","
        strsql=strsql & " Campos = " & iif(Campos = Nothing, "NULL", "'" & Replace(Campos, "'", "''") & "'")

        ' IDPDF is not in the SET list, so the key itself cannot be changed through Modifica.
        strsql=strsql & " WHERE IDPDF = " & IDPDF.toString

        objConexionDB.EjecutaDB(strsql)

        _Err=objConexionDB.Err
        _ErrorStr=objConexionDB.ErrorStr
    End Sub

    Private Function _SeleccionaLlave() As DataSet
        Dim objConexionDB As Object
        Dim strsql As String

        objConexionDB=TipoDB("strConnSQL")
        CadenaOuter()
        ' Left joins keep PDF rows whose IDTipoPDF, IDBodega or IDCompania is NULL or unmatched;
        ' only the joined name columns come back NULL.
        strsql="SELECT P.IDPDF,P.Nombre,P.IDTipoPDF,TP.Nombre NombreTipoPDF,P.IDBodega,B.Nombre NombreBodega,P.IDCompania,C.Nombre NombreCompania,CopiasCartaX,CopiasCartaY,LineasDetalle,Consulta,Campos "
        strsql=strsql & " FROM PDF P left join TipoPDF TP on P.IDTipoPDF=TP.IDTipoPDF"
        strsql=strsql & " left join Bodega B on P.IDBodega=B.IDBodega"
        strsql=strsql & " left join Compania C on P.IDcompania=C.IDCompania"
        ' _SeleccionaProceso reads only the first row of this result.
        strsql=strsql & " WHERE IDPDF = " & IDPDF.toString

        ' The result table is named "PDF" and is reached as Tables(0) by the callers here.
        _SeleccionaLlave = objConexionDB.SeleccionaDB(strsql,"PDF")
        _Err=objConexionDB.Err
        _ErrorStr=objConexionDB.ErrorStr

    End Function

    Private Function _Selecciona() As DataSet
        Dim objConexionDB As Object
        Dim strsql As String

        objConexionDB=TipoDB("strConnSQL")
        CadenaOuter()
        strsql="SELECT P.IDPDF,P.Nombre,P.IDTipoPDF,TP.Nombre NombreTipoPDF,P.IDBodega,B.Nombre NombreBodega,P.IDCompania,C.Nombre NombreCompania,CopiasCartaX,CopiasCartaY,LineasDetalle,Consulta,Campos "
        strsql=strsql & " FROM PDF P left join TipoPDF TP on P.IDTipoPDF=TP.IDTipoPDF"
        strsql=strsql & " left join Bodega B on P.IDBodega=B.IDBodega"
        strsql=strsql & " left join Compania C on P.IDcompania=C.IDCompania"
        ' CampoOrdena and TipoOrdena are appended as written; for example, "Nombre" and "DESC"
        ' give " ORDER BY Nombre DESC".
        strsql=strsql & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        _Selecciona = objConexionDB.SeleccionaDB(strsql,"PDF")
        _Err = objConexionDB.Err
        _ErrorStr = objConexionDB.ErrorStr

    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim objConexionDB As Object
        Dim strsql As String

        objConexionDB=TipoDB("strConnSQL")
        CadenaOuter()
        strsql="SELECT P.IDPDF,P.Nombre,P.IDTipoPDF,TP.Nombre NombreTipoPDF,P.IDBodega,B.Nombre NombreBodega,P.IDCompania,C.Nombre NombreCompania,CopiasCartaX,CopiasCartaY,LineasDetalle,Consulta,Campos"
        strsql=strsql & " FROM PDF P left join TipoPDF TP on P.IDTipoPDF=TP.IDTipoPDF"
        strsql=strsql & " left join Bodega B on P.IDBodega=B.IDBodega"
        strsql=strsql & " left join Compania C on P.IDcompania=C.IDCompania"
        ' Always-true condition so every search case can append " AND ..." without checking
        ' whether a WHERE already exists.
        strsql=strsql & " WHERE 1 = 1"

        ' Any other CampoBusca, IDBodega and IDCompania included, adds no condition, so every row
        ' is returned in order.
        Select Case CampoBusca
            Case "IDPDF"
                ' Val reads the leading number, so "12abc" filters on 12 and non-numeric text
                ' filters on 0.
                strsql=strsql & " AND IDPDF = " & Val(ValorBusca).ToString
            Case "Nombre"
                ' Prefix match: ValorBusca "Fac" yields LIKE 'Fac%'.
                strsql=strsql & " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoPDF"
                strsql=strsql & " AND P.IDTipoPDF = " & Val(ValorBusca).ToString
            Case "NombreTipoPDF"
                strsql=strsql & " AND TP.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strsql=strsql & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        _SeleccionaBusca = objConexionDB.SeleccionaDB(strsql,"PDF")
        _Err = objConexionDB.Err
        _ErrorStr = objConexionDB.ErrorStr

    End Function


    Private Sub _SeleccionaProceso()
        dim rsDatos As DataSet
        dim Tabla as DataTable

        rsDatos=_SeleccionaLlave()
        ' If the query failed, the properties keep their previous values and _Err already holds
        ' the connection's error.
        if not _Err Then
            Tabla = rsDatos.Tables(0)
            ' An empty result is turned into an error here, with a message naming the IDPDF that
            ' was asked for.
            if Tabla.Rows.count >0 then
                IDPDF= Tabla.Rows(0).item("IDPDF")
                Nombre=Tabla.Rows(0).item("Nombre")
                ' A NULL column becomes Nothing, which an Integer property stores as 0; a later
                ' Modifica writes that 0 back as NULL, so the value round-trips.
                IDTipoPDF=iif(Tabla.Rows(0).IsNull("IDTipoPDF"), Nothing,Tabla.Rows(0).item("IDTipoPDF"))
                NombreTipoPDF=iif(Tabla.Rows(0).IsNull("NombreTipoPDF"), Nothing,Tabla.Rows(0).item("NombreTipoPDF"))
                IDBodega=iif(Tabla.Rows(0).IsNull("IDBodega"), Nothing,Tabla.Rows(0).item("IDBodega"))
                NombreBodega=iif(Tabla.Rows(0).IsNull("NombreBodega"), Nothing,Tabla.Rows(0).item("NombreBodega"))
                IDCompania=iif(Tabla.Rows(0).IsNull("IDCompania"), Nothing,Tabla.Rows(0).item("IDCompania"))
                NombreCompania=iif(Tabla.Rows(0).IsNull("NombreCompania"), Nothing,Tabla.Rows(0).item("NombreCompania"))
                LineasDetalle=iif(Tabla.Rows(0).IsNull("LineasDetalle"), Nothing,Tabla.Rows(0).item("LineasDetalle"))
                CopiasCartaX=iif(Tabla.Rows(0).IsNull("CopiasCartaX"), Nothing,Tabla.Rows(0).item("CopiasCartaX"))
                CopiasCartaY=iif(Tabla.Rows(0).IsNull("CopiasCartaY"), Nothing,Tabla.Rows(0).item("CopiasCartaY"))
                Consulta=iif(Tabla.Rows(0).IsNull("Consulta"), Nothing,Tabla.Rows(0).item("Consulta"))
                Campos=iif(Tabla.Rows(0).IsNull("Campos"), Nothing,Tabla.Rows(0).item("Campos"))
            Else
                _Err=true
                _ErrorStr="Falta información en la entidad PDF para IDPDF " & IDPDF.ToString

            end if
        end if

        ' Releases the DataSet and DataTable once their values have been copied into the
        ' properties.
        if not rsDatos is Nothing then
            rsDatos.Dispose
            rsDatos=Nothing
        end if
        if not Tabla is Nothing then
            Tabla.Dispose
            Tabla=Nothing
        end if
    End Sub

    Private Function _Maximo() As long
        Dim objConexionDB As Object
        Dim strsql As String

        objConexionDB=TipoDB("strConnSQL")
        strsql="SELECT Max(IDPDF) FROM PDF"
        ' Val turns the text returned by CampoDB into a number, reading any leading digits.
        _Maximo=val(objConexionDB.CampoDB(strsql))
        _Err = objConexionDB.Err
        _ErrorStr = objConexionDB.ErrorStr
    End Function


    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        ' A Seleccion outside the enum matches no case and returns Nothing.
        Select Case Seleccion
            Case TipoBusqueda.IDPDF
                _ComboSeleccion="IDPDF"
            Case TipoBusqueda.Nombre
                _ComboSeleccion="Nombre"
            Case TipoBusqueda.IDTipoPDF
                _ComboSeleccion="IDTipoPDF"
            Case TipoBusqueda.IDBodega
                _ComboSeleccion="IDBodega"
            Case TipoBusqueda.IDCompania
                _ComboSeleccion="IDCompania"
        End Select
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim objConexionDB As Object
        Dim strsql As String
        dim rsDatos As DataSet
        dim Tabla as DataTable
        dim Fila as DataRow

        objConexionDB=TipoDB("strConnSQL")
        strsql="SELECT IDPDF, Nombre FROM PDF"

        rsDatos=objConexionDB.SeleccionaDB(strsql,"PDF")
        _Err = objConexionDB.Err
        _ErrorStr = objConexionDB.ErrorStr
        ' The dropdown is cleared and refilled only when the query succeeds; on error it keeps its
        ' old items.
        if not _Err Then
            Tabla = rsDatos.Tables(0)
            ComboBox.Items.Clear
            if Tabla.Rows.count >0 then
                ' Each PDF row becomes one item whose text is Nombre and whose value is IDPDF.
                for each Fila in Tabla.Rows
                    ComboBox.Items.Add(Fila.item("Nombre"))
                    ' The item just added is the last one, at Count-1, so its Value is set there.
                    ComboBox.Items(ComboBox.Items.Count-1).Value = Fila.item("IDPDF")
                next
            End if
        End if

        if not rsDatos is Nothing then
            rsDatos.Dispose
            rsDatos=Nothing
        end if
        if not Tabla is Nothing then
            Tabla.Dispose
            Tabla=Nothing
        end if
    End sub

    Private Sub _CargaComboDBDetalles(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim objConexionDB As Object
        Dim strsql As String
        dim rsDatos As DataSet
        dim Tabla as DataTable
        dim arrFila() as String
        dim i as integer

        objConexionDB=TipoDB("strConnSQL")
        ' Reads only the Campos column of the current IDPDF's row.
        strsql="SELECT Campos FROM PDF Where IDPDF='" & IDPDF.ToString & "'"

        rsDatos=objConexionDB.SeleccionaDB(strsql,"PDF")
        _Err = objConexionDB.Err
        _ErrorStr = objConexionDB.ErrorStr
        if not _Err Then
            Tabla = rsDatos.Tables(0)
            ComboBox.Items.Clear
            if Tabla.Rows.count >0 then
                ' Splits on commas without trimming: "A, B" gives "A" and " B", each as both text
                ' and value.
                arrFila=Tabla.Rows(0).Item(0).ToString.Split(",")
                for i=0 to arrFila.Length - 1
                    ComboBox.Items.Add(arrFila(i).ToString)
                    ' Index i matches the new item because the list was cleared before the loop.
                    ComboBox.Items(i).Value = arrFila(i).ToString
                next
            End if
        End if

        if not rsDatos is Nothing then
            rsDatos.Dispose
            rsDatos=Nothing
        end if
        if not Tabla is Nothing then
            Tabla.Dispose
            Tabla=Nothing
        end if
    End sub

    ''' <summary>
    ''' The public members below only call their private underscore methods, so behavior and error
    ''' state are exactly theirs.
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

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function Selecciona() As DataSet
        Selecciona=_Selecciona()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca=_SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        ' The order of these names fixes the TipoBusqueda positions that _ComboSeleccion maps back
        ' to names.
        _ComboBusqueda("IDPDF, Nombre, IDTipoPDF, IDBodega, IDCompania",ddlBusqueda)
    End Sub

   Public Function Maximo() as long
        Maximo=_Maximo()
    End Function

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion=_ComboSeleccion(Seleccion)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End sub

    Public Sub CargaComboDBDetalles(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDBDetalles(ComboBox)
    End sub

    ''' <summary>
    ''' Builds a temporary instance, loads it by key, and returns its Nombre, or Nothing when the
    ''' query fails or no row has that key; _ID is converted implicitly to the Integer IDPDF, so "7"
    ''' loads row 7.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As String) As String
        Dim objPDF1 As new PDF1_Class

        objPDF1.IDPDF=_ID
        objPDF1.SeleccionaProceso
        if not objPDF1.Err then
            readindex=objPDF1.Nombre
        else
            readindex=nothing
        end if
    End Function

End Class
