''' <summary>
''' Maps one row of the DetalleTareaIngreso table to properties and builds SQL text from them for
''' insert, update, delete and select. The SQL runs on the object returned by the inherited
''' TipoDB("strConnSQL"). Each public method forwards to a private twin that assembles the statement
''' and runs it through EjecutaDB or SeleccionaDB. The twin then copies that object's Err and
''' ErrorStr into the inherited _Err and _ErrorStr for callers to read. Assigning Comando before a
''' call makes every later statement use the overloads that also receive that command, and reads are
''' ordered by the inherited CampoOrdena and TipoOrdena through a fixed column list.
''' </summary>
Public Class DetalleTareaIngreso_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB; it is typed as Object, so those calls
    ''' are late-bound.
    ''' </summary>
    Private _Comando As Object
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(value As Object)
            _Comando = value
            ' Any assignment, even Nothing, sets the flag, and no code here clears it, so every
            ' later statement on this instance uses the Comando overloads.
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Chooses between the plain and the Comando overloads in every data-access method; False until
    ''' Comando is assigned.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
#Region "Atributos de la tabla"
    Private _IDTarea As System.String
    Private Enum TipoBusqueda
        IDTarea
        IDBodega
        IDCompania
        IDTipoIngreso
        IDEstadoTarea
    End Enum
    ''' <summary>
    ''' Only IDTarea is defined, so _CreaCadenaElimina always filters on the task key.
    ''' </summary>
    Public Enum TipoElimina
        IDTarea
    End Enum
    Public Enum TipoModicacion
        IDEstadoTarea
    End Enum
    Public Enum TipoConsulta
        IDTareaEstadoTareaDiferentes
    End Enum
    Private _IDBodega As System.Int64
    Private _IDCompania As System.Int64
    Private _IDTipoIngreso As System.Int32
    Private _IDEstadoTarea As System.Int32
    Private _IDUsuario As System.String
    Private _IDEquipo As System.Int32
    Private _IDConjunto As System.String
    Private _IDUbicacionOrigen As System.Int64
    Private _IDUbicacionDestino As System.Int64
    Private _IDAnden As System.Int32
#End Region
#Region "Propiedades"
    Public Property IDTarea() As System.String
        Get
            Return _IDTarea
        End Get
        Set(value As System.String)
            _IDTarea = value
        End Set
    End Property
    Public Property IDBodega() As System.Int64
        Get
            Return _IDBodega
        End Get
        Set(value As System.Int64)
            _IDBodega = value
        End Set
    End Property
    Public Property IDCompania() As System.Int64
        Get
            Return _IDCompania
        End Get
        Set(value As System.Int64)
            _IDCompania = value
        End Set
    End Property
    Public Property IDTipoIngreso() As System.Int32
        Get
            Return _IDTipoIngreso
        End Get
        Set(value As System.Int32)
            _IDTipoIngreso = value
        End Set
    End Property
    Public Property IDEstadoTarea() As System.Int32
        Get
            Return _IDEstadoTarea
        End Get
        Set(value As System.Int32)
            _IDEstadoTarea = value
        End Set
    End Property
    Public Property IDUsuario() As System.String
        Get
            Return _IDUsuario
        End Get
        Set(value As System.String)
            _IDUsuario = value
        End Set
    End Property
    Public Property IDEquipo() As System.Int32
        Get
            Return _IDEquipo
        End Get
        Set(value As System.Int32)
            _IDEquipo = value
        End Set
    End Property
    Public Property IDConjunto() As System.String
        Get
            Return _IDConjunto
        End Get
        Set(value As System.String)
            _IDConjunto = value
        End Set
    End Property
    Public Property IDUbicacionOrigen() As System.Int64
        Get
            Return _IDUbicacionOrigen
        End Get
        Set(value As System.Int64)
            _IDUbicacionOrigen = value
        End Set
    End Property
    Public Property IDUbicacionDestino() As System.Int64
        Get
            Return _IDUbicacionDestino
        End Get
        Set(value As System.Int64)
            _IDUbicacionDestino = value
        End Set
    End Property
    Public Property IDAnden() As System.Int32
        Get
            Return _IDAnden
        End Get
        Set(value As System.Int32)
            _IDAnden = value
        End Set
    End Property
#End Region
#Region "Métodos de acceso a datos"
    ''' <summary>
    ''' Builds a one-row INSERT from the current property values; IDBodega, IDCompania,
    ''' IDTipoIngreso and IDEstadoTarea are always written as numbers, zero included, while the
    ''' optional columns become NULL when empty.
    ''' </summary>
    Private Sub _Agrega()
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO DetalleTareaIngreso (IDTarea,IDBodega,IDCompania,"
        strSQL &= " IDTipoIngreso,IDEstadoTarea,IDUsuario,IDEquipo,IDConjunto,"
        strSQL &= " IDUbicacionOrigen, IDUbicacionDestino, IDAnden)"
        strSQL &= " VALUES ('"
        ' Single quotes are doubled so the text stays inside its literal, for example AB'C is
        ' written as 'AB''C'.
        strSQL &= Replace(IDTarea, "'", "''") & "',"
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ","
        strSQL &= IDTipoIngreso.ToString & ","
        strSQL &= IDEstadoTarea.ToString & ","
        ' A String compared with vbNullString by = is also equal when it is empty, so both Nothing
        ' and an empty string are stored as NULL.
        strSQL &= IIf(IDUsuario = vbNullString, "NULL", "'" & Replace(IDUsuario, "'", "''") & "'") & "," ''IDUsuario
        ' Comparing a numeric value with Nothing means comparing it with 0, so IDEquipo = 0 is
        ' written as NULL and IDEquipo = 7 as 7; the numeric columns below follow the same rule.
        strSQL &= IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        strSQL &= IIf(IDConjunto = vbNullString, "NULL", "'" & Replace(IDConjunto, "'", "''") & "'") & "," ''IDConjunto
        strSQL &= IIf(IDUbicacionOrigen = Nothing, "NULL", IDUbicacionOrigen.ToString) & "," ''IDUbicacionOrigen
        strSQL &= IIf(IDUbicacionDestino = Nothing, "NULL", IDUbicacionDestino.ToString) & "," ''IDUbicacionDestino
        ' Closes the VALUES list, whose eleven entries must stay in the order of the eleven column
        ' names above.
        strSQL &= IIf(IDAnden = Nothing, "NULL", IDAnden.ToString) & ")" ''IDAnden

        ' With Comando set, the statement goes through the overload that also receives that
        ' command; otherwise EjecutaDB gets only the SQL.
        If _EsTransaccion = True Then
            dbTabla.EjecutaDB(strSQL, Comando)
        Else
            dbTabla.EjecutaDB(strSQL)
        End If

        ' The database object's Err and ErrorStr are copied after every call, so the caller can
        ' inspect the outcome of this statement.
        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes the rows whose IDTarea equals the current property; the text matches what
    ''' _Elimina(TipoElimina.IDTarea) builds.
    ''' </summary>
    Private Sub _Elimina()
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM DetalleTareaIngreso"
        strSQL &= " WHERE IDTarea = '" & Replace(IDTarea, "'", "''") & "'"

        If _EsTransaccion = True Then
            dbTabla.EjecutaDB(strSQL, Comando)
        Else
            dbTabla.EjecutaDB(strSQL)
        End If

        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns the DELETE text for the chosen filter; a value outside the enum leaves the bare
    ''' DELETE with no WHERE clause.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim strBase As String = "DELETE FROM DetalleTareaIngreso"
        Select Case TipoEliminacion
            Case TipoElimina.IDTarea
                strBase &= " WHERE IDTarea = '" & Replace(IDTarea, "'", "''") & "'"
        End Select
        Return strBase
    End Function
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim strSQL As String = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion = True Then
            dbTabla.EjecutaDB(strSQL, Comando)
        Else
            dbTabla.EjecutaDB(strSQL)
        End If

        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Sub
    ''' <summary>
    ''' Rewrites every non-key column of the rows matching IDTarea, using the same NULL rules as
    ''' _Agrega; IDTarea appears only in the WHERE clause, so this method cannot change it.
    ''' </summary>
    Private Sub _Modifica()
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE DetalleTareaIngreso SET "
        strSQL &= " IDBodega = " & IDBodega.ToString & ","
        strSQL &= " IDCompania = " & IDCompania.ToString & ","
        strSQL &= " IDTipoIngreso = " & IDTipoIngreso.ToString & ","
        strSQL &= " IDEstadoTarea = " & IDEstadoTarea.ToString & ","
        strSQL &= " IDUsuario = " & IIf(IDUsuario = vbNullString, "NULL", "'" & Replace(IDUsuario, "'", "''") & "'") & "," ''IDUsuario
        strSQL &= " IDEquipo = " & IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        strSQL &= " IDConjunto = " & IIf(IDConjunto = vbNullString, "NULL", "'" & Replace(IDConjunto, "'", "''") & "'") & "," ''IDConjunto
        strSQL &= " IDUbicacionOrigen = " & IIf(IDUbicacionOrigen = Nothing, "NULL", IDUbicacionOrigen.ToString) & "," ''IDUbicacionOrigen
        strSQL &= " IDUbicacionDestino = " & IIf(IDUbicacionDestino = Nothing, "NULL", IDUbicacionDestino.ToString) & "," ''IDUbicacionDestino
        ' The last assignment has no trailing comma because the WHERE clause follows directly.
        strSQL &= " IDAnden = " & IIf(IDAnden = Nothing, "NULL", IDAnden.ToString)
        strSQL &= " WHERE IDTarea = '" & Replace(IDTarea, "'", "''") & "'"

        If _EsTransaccion = True Then
            dbTabla.EjecutaDB(strSQL, Comando)
        Else
            dbTabla.EjecutaDB(strSQL)
        End If

        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Sub
    ''' <summary>
    ''' The value read from the strDB setting is replaced on the next line, so the result is the
    ''' bare update prefix whatever TipoMod is; the setting must still exist, or GetValue(0) fails
    ''' before that.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModicacion) As String
        Dim strBase As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
        strBase = "UPDATE DetalleTareaIngreso SET"

        Return strBase
    End Function
    ''' <summary>
    ''' Runs the text from _CreaCadenaModificacion on the same plain or Comando path as the other
    ''' writers.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModicacion)
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim SQLStr As String = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion = True Then
            dbTabla.EjecutaDB(SQLStr, Comando)
        Else
            dbTabla.EjecutaDB(SQLStr)
        End If

        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Sub
    ''' <summary>
    ''' Produces the ORDER BY clause, accepting only a listed column and ASC or DESC and falling
    ''' back to IDTarea otherwise; for example, CampoOrdena "idbodega" with TipoOrdena " desc "
    ''' gives " ORDER BY IDBodega DESC", while "Otro" gives " ORDER BY IDTarea".
    ''' </summary>
    Private Function _CadenaOrdena() As String
        ' Either value empty or Nothing means no sort was chosen.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            Return " ORDER BY IDTarea"
        End If
        Dim Columnas() As String = {"IDTarea", "IDBodega", "IDCompania", "IDTipoIngreso", "IDEstadoTarea", _
                                    "IDUsuario", "IDEquipo", "IDConjunto", "IDUbicacionOrigen", _
                                    "IDUbicacionDestino", "IDAnden"}
        Dim Campo As String = Trim(CStr(CampoOrdena))
        Dim Tipo As String = UCase(Trim(CStr(TipoOrdena)))
        If Tipo <> "ASC" And Tipo <> "DESC" Then
            Return " ORDER BY IDTarea"
        End If
        For Each Columna As String In Columnas
            ' The match ignores case, but the clause uses the spelling from the list, so the
            ' caller's text never reaches the SQL.
            If String.Equals(Columna, Campo, StringComparison.OrdinalIgnoreCase) Then
                Return " ORDER BY " & Columna & " " & Tipo
            End If
        Next
        Return " ORDER BY IDTarea"
    End Function
    ''' <summary>
    ''' Returns all rows in the order from _CadenaOrdena, passing DetalleTareaIngreso as the table
    ''' name to SeleccionaDB; the function name serves as the return variable.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTarea,IDBodega,IDCompania,IDTipoIngreso,IDEstadoTarea,"
        strSQL &= " IDUsuario,IDEquipo,IDConjunto,IDUbicacionOrigen,"
        strSQL &= " IDUbicacionDestino,IDAnden"
        strSQL &= " FROM DetalleTareaIngreso"

        strSQL &= _CadenaOrdena()

        If _EsTransaccion = True Then
            _Selecciona = dbTabla.SeleccionaDB(strSQL, "DetalleTareaIngreso", Comando)
        Else
            _Selecciona = dbTabla.SeleccionaDB(strSQL, "DetalleTareaIngreso")
        End If

        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Function
    ''' <summary>
    ''' Same column list and ordering as _Selecciona, narrowed to the rows whose IDTarea equals the
    ''' property value.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTarea,IDBodega,IDCompania,IDTipoIngreso,IDEstadoTarea,"
        strSQL &= " IDUsuario,IDEquipo,IDConjunto,IDUbicacionOrigen,"
        strSQL &= " IDUbicacionDestino,IDAnden"
        strSQL &= " FROM DetalleTareaIngreso"
        strSQL &= " WHERE IDTarea = '" & Replace(IDTarea, "'", "''") & "'"


        strSQL &= _CadenaOrdena()

        If _EsTransaccion = True Then
            _SeleccionaLlave = dbTabla.SeleccionaDB(strSQL, "DetalleTareaIngreso", Comando)
        Else
            _SeleccionaLlave = dbTabla.SeleccionaDB(strSQL, "DetalleTareaIngreso")
        End If

        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Function
    ''' <summary>
    ''' Builds the same unfiltered statement as _Selecciona, so both return the same rows in the
    ''' same order.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim dbTabla As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTarea,IDBodega,IDCompania,IDTipoIngreso,IDEstadoTarea,"
        strSQL &= " IDUsuario,IDEquipo,IDConjunto,IDUbicacionOrigen,"
        strSQL &= " IDUbicacionDestino,IDAnden"
        strSQL &= " FROM DetalleTareaIngreso"

        strSQL &= _CadenaOrdena()

        If _EsTransaccion = True Then
            _SeleccionaBusca = dbTabla.SeleccionaDB(strSQL, "DetalleTareaIngreso", Comando)
        Else
            _SeleccionaBusca = dbTabla.SeleccionaDB(strSQL, "DetalleTareaIngreso")
        End If

        Me._Err = dbTabla.Err
        Me._ErrorStr = dbTabla.ErrorStr
    End Function
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strSQL As String
        Return strSQL
    End Function
#End Region
#Region "Métodos públicos de acceso a datos"
    ''' <summary>
    ''' The public methods only forward to the private ones, so each statement's text and error
    ''' copying lives in the region above.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Sub Modifica(ByVal TipoMod As TipoModicacion)
        _Modifica(TipoMod)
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
    ''' <summary>
    ''' Passes IDTarea as the column name, together with the caller's control by reference, to the
    ''' inherited _ComboBusqueda.
    ''' </summary>
    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDTarea", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
#End Region
End Class
