''' <summary>
''' Stores and queries rows of the RecepcionTransporte table by building SQL text from the entity
''' properties and passing it to the data-access object returned by TipoDB("strConnSQL"). The public
''' methods are thin wrappers over private ones. Writes (_Agrega, _Elimina and both _Modifica) go
''' through EjecutaDB, and reads go through SeleccionaDB; each of these copies DB.Err and
''' DB.ErrorStr into _Err and _ErrorStr, so callers must test _Err after each call. Across the
''' builders, a zero number or an empty string means "no value": on writes it becomes SQL NULL, and
''' in the optional-filter queries it drops that filter. A read either returns a DataSet, loads the
''' first matching row back into the properties (_SeleccionaProceso), or returns a row count
''' (_CuentaPorCondicion). Once Comando has been assigned, every later statement is sent with that
''' command object.
''' </summary>
Public Class RecepcionTransporte_Class
    Inherits RecepcionTransporteGenerica_Class

    '   Manejo del estado de las transacciones
    '   Si la variable es Nothing, la transacción termina dentro
    '   de la clase. Si es nueva, se continúa; pero si se trata de
    '   la misma transacción, se debe conservar.
    Private _Comando As Object
    ''' <summary>
    ''' Decides between the one-argument and two-argument forms of EjecutaDB and SeleccionaDB in
    ''' every data method. It starts False, and only the Comando setter changes it; nothing in this
    ''' class sets it back. So once Comando has been assigned, even to Nothing, every later call on
    ''' this instance passes Comando to the data layer.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Typed as Object, so the command object is handed to the data layer late-bound and this class
    ''' never inspects it. Assign it before calling any data method that must run with it, because
    ''' the flag is set only by the setter.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' The flag records that the setter ran, not that the stored value is non-empty. The
            ' data methods test this flag rather than testing _Comando for Nothing.
            _EsTransaccion = True
        End Set
    End Property

    '   Duplica los apóstrofos de un valor de texto para la instrucción SQL
    Private Function _TextoSQL(ByVal Valor As String) As String
        ' Every text value placed between quotes in the statements below goes through here. For
        ' example, Cajon 'A' becomes Cajon ''A'', which SQL reads back as the original single
        ' quotes inside one literal. No other character is changed, so LIKE wildcards such as %
        ' and _ keep their meaning.
        Return Replace(Valor, "'", "''")
    End Function

    '   Arma la cláusula ORDER BY con el campo y tipo de ordenamiento indicados;
    '   si no se indican o no son un nombre de columna y un sentido válidos, usa el predeterminado
    Private Function _CadenaOrdena(ByVal CampoPredeterminado As String) As String
        ' Both inherited sort properties must be set, or the caller's default column is used.
        ' Comparing a string with = Nothing is also true for an empty string. Or evaluates both
        ' sides, which is harmless here.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY " & CampoPredeterminado
        End If

        ' Normalises the direction before it is checked, so " desc " is read as DESC. The
        ' normalised form is what gets appended, not the raw property value.
        Dim sTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' The pattern accepts one or more dotted identifier parts. Each part is either word
        ' characters or a bracketed name, with optional surrounding spaces. "R.Peso" and
        ' "R.[Nombre Bodega]" pass. "Peso, Nota1" fails because of the comma, and so does anything
        ' with parentheses or operators. Any failure, or a direction other than ASC or DESC, falls
        ' back to the default column with no direction.
        If (sTipo <> "ASC" AndAlso sTipo <> "DESC") OrElse _
           Not System.Text.RegularExpressions.Regex.IsMatch(CStr(CampoOrdena), "^\s*(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))*\s*$") Then
            Return " ORDER BY " & CampoPredeterminado
        End If

        ' CampoOrdena is appended exactly as it passed the pattern, so any outer spaces are kept.
        ' For example, CampoOrdena "R.Peso" and TipoOrdena "desc" give " ORDER BY R.Peso DESC".
        Return " ORDER BY " & CampoOrdena & " " & sTipo
    End Function

    ''' <summary>
    ''' Inserts one row from the current property values. IDRecepcionTransporte is supplied by the
    ''' caller, not generated here, so a duplicate key is reported only through the data layer's
    ''' error fields.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object, strSQL As String

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        strSQL = "INSERT INTO RecepcionTransporte(IDRecepcionTransporte, IDBodega, IDCompania, IDTipoRecepcion,"
        ' The 26 column names must stay in the same order as the values appended below. Adding or
        ' moving a column means editing both lists together.
        strSQL += " IDSubtipoRecepcion, IDEstadoRecepcion, IDEstadoOperacion, IDTipoTransporte, IDUnidadTransporte,"
        strSQL += " IDCitaTransporte, IDAnden, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon,"
        strSQL += " NombreOperador, Peso, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        strSQL += " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"
        ' The key is quoted text. The next six values are written as plain numbers with no NULL
        ' mapping, so a zero in any of them is inserted as 0, not as NULL.
        strSQL += " VALUES('" & _TextoSQL(IDRecepcionTransporte) & "'," & IDBodega.ToString & ","
        strSQL += IDCompania.ToString & "," & IDTipoRecepcion.ToString & "," & IDSubTipoRecepcion.ToString & ","
        strSQL += IDEstadoRecepcion.ToString & "," & IDEstadoOperacion.ToString & ","
        ' Optional numeric columns map 0 to NULL. For example, IDTipoTransporte 0 gives "NULL" and
        ' 7 gives "7". IIf evaluates both branches, so ToString runs even when the result is NULL;
        ' that is harmless for a number.
        strSQL += IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & ","
        strSQL += IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & ","
        ' Optional text columns become NULL when the property is Nothing or an empty string,
        ' because a VB string compared with = Nothing treats both the same way. Otherwise the
        ' value is quoted after doubling any apostrophes.
        strSQL += IIf(IDCitaTransporte = Nothing, "NULL", "'" & _TextoSQL(IDCitaTransporte) & "'") & ","
        strSQL += IIf(IDAnden = 0, "NULL", IDAnden.ToString) & ","
        strSQL += IIf(IDAreaCajon = 0, "NULL", IDAreaCajon.ToString) & ","
        strSQL += IIf(IDPasilloCajon = Nothing, "NULL", "'" & _TextoSQL(IDPasilloCajon) & "'") & ","
        strSQL += IIf(IDLadoCajon = 0, "NULL", IDLadoCajon.ToString) & ","
        strSQL += IIf(IDCajon = 0, "NULL", IDCajon.ToString) & ","
        strSQL += IIf(NombreOperador = Nothing, "NULL", "'" & _TextoSQL(NombreOperador) & "'") & ","
        ' Peso follows the same rule as the IDs: a weight of exactly 0 is stored as NULL, not as
        ' 0.
        strSQL += IIf(Peso = 0, "NULL", Peso.ToString) & ","
        strSQL += IIf(PlacaTractor = Nothing, "NULL", "'" & _TextoSQL(PlacaTractor) & "'") & ","
        strSQL += IIf(PlacaRemolque1 = Nothing, "NULL", "'" & _TextoSQL(PlacaRemolque1) & "'") & ","
        strSQL += IIf(PlacaRemolque2 = Nothing, "NULL", "'" & _TextoSQL(PlacaRemolque2) & "'") & ","
        strSQL += IIf(NoEcoTractor = Nothing, "NULL", "'" & _TextoSQL(NoEcoTractor) & "'") & ","
        strSQL += IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & _TextoSQL(NoEcoRemolque1) & "'") & ","
        strSQL += IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & _TextoSQL(NoEcoRemolque2) & "'") & ","
        strSQL += IIf(Observacion = Nothing, "NULL", "'" & _TextoSQL(Observacion) & "'") & ","
        strSQL += IIf(Nota1 = Nothing, "NULL", "'" & _TextoSQL(Nota1) & "'") & ","
        ' The last value closes the VALUES list, so it has no trailing comma. A new column added
        ' after it needs a comma added here.
        strSQL += IIf(Nota2 = Nothing, "NULL", "'" & _TextoSQL(Nota2) & "'") & ")"

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            '   Ejecutando sin transacción
            DB.EjecutaDB(strSQL)
        End If

        '   Verificando errores
        _Err = DB.Err
        ' Both error fields are overwritten on every call. An error from an earlier call is lost
        ' unless the caller tested _Err in between.
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by key only. If no row matches, the statement simply affects nothing; this class
    ''' does not treat that as an error.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object, strSQL As String

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        strSQL = "DELETE FROM RecepcionTransporte"
        ' Only IDRecepcionTransporte is read for the delete, so the other properties may hold
        ' anything.
        strSQL = strSQL & " WHERE IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            '   Ejecutando sin transacción
            DB.EjecutaDB(strSQL)
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Selects which column group the partial update writes. The Select in _CreaCadenaModificacion
    ''' has a case for each of the five values.
    ''' </summary>
    Public Enum TipoModificacion
        EstadoRecepcion
        EstadoOperacion
        Anden
        Cajon
        CitaTransporte
    End Enum

    ''' <summary>
    ''' Builds an UPDATE that changes only the columns of the chosen group and always keys on
    ''' IDRecepcionTransporte. Any other columns in the row keep their stored values.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As RecepcionTransporte_Class.TipoModificacion) As String
        Dim strSQL As String = "UPDATE RecepcionTransporte SET"

        '   Definiendo las columnas a modificar y la llave de acceso
        Select Case OpcionModifica
            Case RecepcionTransporte_Class.TipoModificacion.EstadoRecepcion
                ' State columns are written as plain numbers, so a zero state is stored as 0, not
                ' NULL.
                strSQL = strSQL & " IDEstadoRecepcion = " & IDEstadoRecepcion.ToString
                '   Definiendo las condiciones
                strSQL = strSQL & " WHERE IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"
            Case RecepcionTransporte_Class.TipoModificacion.EstadoOperacion
                strSQL = strSQL & " IDEstadoOperacion = " & IDEstadoOperacion.ToString
                '   Definiendo las condiciones
                strSQL = strSQL & " WHERE IDRecepcionTransporte= '" & _TextoSQL(IDRecepcionTransporte) & "'"
            Case RecepcionTransporte_Class.TipoModificacion.Anden
                ' Setting IDAnden to 0 before calling Modifica(Anden) clears the dock to NULL. For
                ' example, with IDAnden 0 this yields " IDAnden = NULL".
                strSQL &= " IDAnden = " & IIf(IDAnden = 0, "NULL", IDAnden.ToString)
                '   Definiendo las condiciones
                strSQL = strSQL & " WHERE IDRecepcionTransporte= '" & _TextoSQL(IDRecepcionTransporte) & "'"
            Case RecepcionTransporte_Class.TipoModificacion.Cajon
                ' The four position parts are always written together. Any part left at 0 or empty
                ' becomes NULL, so to clear a position, reset all four properties before the call.
                strSQL &= " IDAreaCajon = " & IIf(IDAreaCajon = 0, "NULL", IDAreaCajon.ToString) & ","
                strSQL &= " IDPasilloCajon = " & IIf(IDPasilloCajon = Nothing, "NULL", "'" & _TextoSQL(IDPasilloCajon) & "'") & ","
                strSQL &= " IDLadoCajon = " & IIf(IDLadoCajon = 0, "NULL", IDLadoCajon.ToString) & ","
                strSQL &= " IDCajon = " & IIf(IDCajon = 0, "NULL", IDCajon.ToString)
                '   Definiendo las condiciones
                strSQL = strSQL & " WHERE IDRecepcionTransporte= '" & _TextoSQL(IDRecepcionTransporte) & "'"
            Case RecepcionTransporte_Class.TipoModificacion.CitaTransporte
                ' The appointment is always written as a quoted literal, with no NULL mapping.
                strSQL = strSQL & " IDCitaTransporte = '" & _TextoSQL(IDCitaTransporte) & "'"
                '   Definiendo las condiciones
                strSQL = strSQL & " WHERE IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Partial update: the SQL comes from _CreaCadenaModificacion. Execution and error copying
    ''' follow the same pattern as the other write methods.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As RecepcionTransporte_Class.TipoModificacion)
        Dim DB As Object, strSQL As String

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        strSQL = _CreaCadenaModificacion(OpcionModifica)

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            '   Ejecutando sin transacción
            DB.EjecutaDB(strSQL)
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Full update: every non-key column is rewritten from the current properties. Load the row
    ''' first (for example with SeleccionaProceso), or columns not set by the caller are overwritten
    ''' with NULL or 0.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object, strSQL As String

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        strSQL = "UPDATE RecepcionTransporte"
        ' The key column is only in the WHERE clause and never in SET, so a record's
        ' IDRecepcionTransporte cannot be changed through this method.
        strSQL &= " SET IDBodega       = " & IDBodega.ToString & ","
        strSQL &= " IDCompania         = " & IDCompania.ToString & ","
        strSQL &= " IDTipoRecepcion    = " & IDTipoRecepcion.ToString & ","
        strSQL &= " IDSubTipoRecepcion = " & IDSubTipoRecepcion.ToString & ","
        strSQL &= " IDEstadoRecepcion  = " & IDEstadoRecepcion.ToString & ","
        strSQL &= " IDEstadoOperacion  = " & IDEstadoOperacion.ToString & ","
        strSQL &= " IDTipoTransporte   = " & IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & ","
        strSQL &= " IDUnidadTransporte = " & IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & ","
        strSQL &= " IDCitaTransporte   = " & IIf(IDCitaTransporte = Nothing, "NULL", "'" & _TextoSQL(IDCitaTransporte) & "'") & ","
        strSQL &= " IDAnden            = " & IIf(IDAnden = 0, "NULL", IDAnden.ToString) & ","
        strSQL &= " IDAreaCajon        = " & IIf(IDAreaCajon = 0, "NULL", IDAreaCajon.ToString) & ","
        strSQL &= " IDPasilloCajon     = " & IIf(IDPasilloCajon = Nothing, "NULL", "'" & _TextoSQL(IDPasilloCajon) & "'") & ","
        strSQL &= " IDLadoCajon        = " & IIf(IDLadoCajon = 0, "NULL", IDLadoCajon.ToString) & ","
        strSQL &= " IDCajon            = " & IIf(IDCajon = 0, "NULL", IDCajon.ToString) & ","
        strSQL &= " NombreOperador     = " & IIf(NombreOperador = Nothing, "NULL", "'" & _TextoSQL(NombreOperador) & "'") & ","
        strSQL &= " Peso               = " & IIf(Peso = 0, "NULL", Peso.ToString) & ","
        strSQL &= " PlacaTractor       = " & IIf(PlacaTractor = Nothing, "NULL", "'" & _TextoSQL(PlacaTractor) & "'") & ","
        strSQL &= " PlacaRemolque1     = " & IIf(PlacaRemolque1 = Nothing, "NULL", "'" & _TextoSQL(PlacaRemolque1) & "'") & ","
        strSQL &= " PlacaRemolque2     = " & IIf(PlacaRemolque2 = Nothing, "NULL", "'" & _TextoSQL(PlacaRemolque2) & "'") & ","
        strSQL &= " NoEcoTractor       = " & IIf(NoEcoTractor = Nothing, "NULL", "'" & _TextoSQL(NoEcoTractor) & "'") & ","
        strSQL &= " NoEcoRemolque1     = " & IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & _TextoSQL(NoEcoRemolque1) & "'") & ","
        strSQL &= " NoEcoRemolque2     = " & IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & _TextoSQL(NoEcoRemolque2) & "'") & ","
        strSQL &= " Observacion        = " & IIf(Observacion = Nothing, "NULL", "'" & _TextoSQL(Observacion) & "'") & ","
        strSQL &= " Nota1              = " & IIf(Nota1 = Nothing, "NULL", "'" & _TextoSQL(Nota1) & "'") & ","
        ' The last SET item has no trailing comma, because the WHERE clause follows directly.
        strSQL &= " Nota2              = " & IIf(Nota2 = Nothing, "NULL", "'" & _TextoSQL(Nota2) & "'")
        '   Definiendo las condiciones
        strSQL = strSQL & " WHERE IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            '   Ejecutando sin transacción
            DB.EjecutaDB(strSQL)
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists all records with their catalog names, optionally narrowed by warehouse and company.
    ''' The sort can be set through CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object, strSQL As String, tbl As DataSet

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        CadenaOuter()
        strSQL = "SELECT  R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        ' The INNER JOINs to Bodega, Compania, TipoRecepcion, SubtipoRecepcion, EstadoRecepcion
        ' and EstadoOperacion drop any record without a matching catalog row. The LEFT OUTER JOINs
        ' keep records whose optional columns are NULL, and return NULL for their names.
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        ' A subtype is matched on both type and subtype, so the same subtype number can name
        ' different rows under different reception types.
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        ' Dock, area and aisle lookups also match on IDBodega, so their IDs are only unique within
        ' a warehouse.
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        ' WHERE 1 = 1 lets each optional filter below start with AND, whichever of them is
        ' present.
        strSQL &= " WHERE 1 = 1"
        ' Zero means no filter. With IDBodega 0 and IDCompania 0, every record is returned.
        If IDBodega <> 0 Then strSQL = strSQL & " AND R.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then strSQL = strSQL & " AND R.IDCompania = " & IDCompania.ToString
        ' The default sort is R.IDRecepcionTransporte unless a valid field and direction have been
        ' set.
        strSQL = strSQL & _CadenaOrdena("R.IDRecepcionTransporte")

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte", Me.Comando)
        Else
            '   Ejecutando sin transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte")
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        ' The DataSet is returned whatever DB.Err says, so the caller should test _Err before
        ' using it. The table name given to SeleccionaDB is RecepcionTransporte.
        Return tbl
    End Function

    ''' <summary>
    ''' Selects which query _Selecciona(OpcionConsulta) and _SeleccionaProceso run. SeleccionaLlave
    ''' is handled only by _SeleccionaProceso, which sends it to _SeleccionaLlave rather than
    ''' through _CreaCondicion.
    ''' </summary>
    Public Enum OpcionConsulta
        SeleccionaLlave
        SeleccionaXAnden
        SeleccionaXTipoRecepcion
        SeleccionaAndenXTipoRecepcion
        SeleccionaXAndenOcupado
        SeleccionaXCajonOcupado
        SeleccionaXPlacaTractor
        SeleccionaXPlacaRemolque1
        SeleccionaXPlacaRemolque2
        SeleccionaXAccionAndenCajon
        SeleccionaXSalir
        SeleccionaXCita
    End Enum

    ''' <summary>
    ''' Records at one dock of one warehouse, with the full column set and catalog names. No ORDER
    ''' BY is added, so row order is whatever the database returns.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXAnden(ByVal cadOuter As String) As String
        Dim strSQL As String

        '   Creando la Instrucción
        strSQL = "SELECT  R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        ' Both filters always apply. With IDAnden 0 the clause reads "R.IDAnden = 0", which does
        ' not match records whose dock is NULL.
        strSQL &= " WHERE R.IDBodega = " & IDBodega.ToString & " AND R.IDAnden = " & IDAnden.ToString

        Return strSQL
    End Function

    ''' <summary>
    ''' Short list for one warehouse, company and reception type, with compact column aliases
    ''' (Recepcion, IDE, IDT, Placa and so on). Code that reads these rows must use the aliases, not
    ''' the table column names.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXTipoRecepcion(ByVal cadOuter As String) As String
        Dim strSQL As String = ""

        ' Only EstadoRecepcion (inner) and TipoTransporte (left) are joined, so this list keeps
        ' records that the full queries would drop for a missing warehouse or company row.
        strSQL = "SELECT  R.IDRecepcionTransporte AS Recepcion, R.IDEstadoRecepcion AS IDE, ER.Nombre AS EstadoRecepcion, R.IDTipoTransporte AS IDT, TT.Nombre AS TipoTransporte, "
        strSQL &= " R.IDCitaTransporte AS Cita, R.IDAnden AS Anden, R.IDCajon AS Cajon, R.PlacaTractor AS Placa, R.PlacaRemolque1 AS PlacaRem1, "
        strSQL &= " R.PlacaRemolque2 AS PlacaRem2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte"
        strSQL &= " WHERE R.IDBodega = " & IDBodega.ToString & " AND R.IDCompania = " & IDCompania.ToString
        strSQL &= " AND R.IDTipoRecepcion = " & IDTipoRecepcion.ToString
        strSQL &= " ORDER BY IDRecepcionTransporte"

        Return strSQL
    End Function

    ''' <summary>
    ''' Dock details for records of one warehouse, company and reception type.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaAndenXTipoRecepcion() As String
        Dim strSQL As String = ""

        strSQL = "SELECT  R.IDAnden AS IDA, A.Nombre AS Anden, A.IDTipoAnden AS IDT, TA.Nombre AS TipoAnden, A.IDUsoAnden AS IDU, UA.Nombre AS UsoAnden"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        ' These are INNER JOINs, so records with no dock, or whose dock lacks a type or use row,
        ' are left out. There is no DISTINCT, so a dock used by several records appears once for
        ' each record.
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden INNER JOIN"
        strSQL &= " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strSQL &= " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden"
        strSQL &= " WHERE R.IDBodega = " & IDBodega.ToString & " AND R.IDCompania = " & IDCompania.ToString
        strSQL &= " AND R.IDTipoRecepcion = " & IDTipoRecepcion.ToString
        strSQL &= " ORDER BY IDRecepcionTransporte"

        Return strSQL
    End Function

    ''' <summary>
    ''' Records at one dock of one warehouse, limited to transport types whose class is not 1. The
    ''' results are ordered by record key.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXAndenOcupado(ByVal cadOuter As String) As String
        Dim strSQL As String

        '   Creando la Instrucción
        strSQL = "SELECT  R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        ' Although TipoTransporte is LEFT JOINed, this condition on TT removes records with no
        ' transport type. A NULL class makes "<> 1" unknown in SQL, and unknown rows are filtered
        ' out.
        strSQL &= " WHERE TT.IDClaseTipoTransporte <> 1"
        strSQL &= " AND R.IDBodega = " & IDBodega.ToString & " AND R.IDAnden = " & IDAnden.ToString
        strSQL &= " ORDER BY IDRecepcionTransporte"

        Return strSQL
    End Function

    ''' <summary>
    ''' Records at one exact box position, made of warehouse, area, aisle, side and box, limited to
    ''' transport classes other than 1.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXCajonOcupado(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT  R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        strSQL &= " WHERE TT.IDClaseTipoTransporte <> 1"
        '   Obteniendo el cajón que ocupó Descarga
        strSQL &= " AND R.IDBodega = " & IDBodega.ToString
        strSQL &= " AND R.IDAreaCajon = " & IDAreaCajon.ToString
        ' The aisle is text and is always quoted. An empty IDPasilloCajon gives R.IDPasilloCajon =
        ' '', which does not match NULL.
        strSQL &= " AND R.IDPasilloCajon = '" & _TextoSQL(IDPasilloCajon) & "'"
        strSQL &= " AND R.IDLadoCajon = " & IDLadoCajon.ToString
        strSQL &= " AND R.IDCajon = " & IDCajon.ToString
        strSQL &= " ORDER BY IDRecepcionTransporte"

        Return strSQL
    End Function

    ''' <summary>
    ''' Records in one warehouse whose tractor plate equals PlacaTractor exactly. The match is not a
    ''' prefix match, and no ORDER BY is added.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXPlacaTractor(ByVal cadOuter As String) As String
        Dim strSQL As String

        '   Creando la Instrucción
        strSQL = "SELECT  R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        ' The warehouse filter always applies, so IDBodega must be set. A value of 0 matches only
        ' rows stored with warehouse 0.
        strSQL &= " WHERE R.IDBodega = " & IDBodega.ToString & " AND R.PlacaTractor = '" & _TextoSQL(PlacaTractor) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' Same as the tractor-plate query, but matched on the first trailer plate.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXPlacaRemolque1(ByVal cadOuter As String) As String
        Dim strSQL As String

        '   Creando la Instrucción
        strSQL = "SELECT  R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        strSQL &= " WHERE R.IDBodega = " & IDBodega.ToString & " AND R.PlacaRemolque1 = '" & _TextoSQL(PlacaRemolque1) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' Same as the tractor-plate query, but matched on the second trailer plate.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXPlacaRemolque2(ByVal cadOuter As String) As String
        Dim strSQL As String

        '   Creando la Instrucción
        strSQL = "SELECT R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        strSQL &= " WHERE R.IDBodega = " & IDBodega.ToString & " AND R.PlacaRemolque2 = '" & _TextoSQL(PlacaRemolque2) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' General query: each property that is non-zero or non-empty adds an exact-match filter. Unset
    ''' properties add nothing, so clear leftover values from earlier calls before using it.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXAccionAndenCajon(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        strSQL &= " WHERE 1 = 1"
        ' The key filter is not qualified with R. It resolves to the RecepcionTransporte column
        ' because no joined table in this query has a column with that name.
        If IDRecepcionTransporte <> Nothing Then strSQL = strSQL & " AND IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"
        If IDBodega <> 0 Then strSQL = strSQL & " AND R.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then strSQL = strSQL & " AND R.IDCompania = " & IDCompania.ToString
        If IDTipoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDTipoRecepcion = " & IDTipoRecepcion.ToString
        If IDSubTipoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDSubtipoRecepcion = " & IDSubTipoRecepcion.ToString
        If IDEstadoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDEstadoRecepcion = " & IDEstadoRecepcion.ToString
        If IDEstadoOperacion <> 0 Then strSQL = strSQL & " AND R.IDEstadoOperacion = " & IDEstadoOperacion.ToString
        If IDTipoTransporte <> 0 Then strSQL = strSQL & " AND R.IDTipoTransporte = " & IDTipoTransporte.ToString
        If IDUnidadTransporte <> 0 Then strSQL = strSQL & " AND R.IDUnidadTransporte = " & IDUnidadTransporte.ToString
        If IDCitaTransporte <> Nothing Then strSQL = strSQL & " AND R.IDCitaTransporte = '" & _TextoSQL(IDCitaTransporte) & "'"
        If IDAnden <> 0 Then strSQL = strSQL & " AND R.IDAnden = " & IDAnden.ToString
        If IDAreaCajon <> 0 Then strSQL = strSQL & " AND R.IDAreaCajon = " & IDAreaCajon.ToString
        If IDPasilloCajon <> Nothing Then strSQL = strSQL & " AND R.IDPasilloCajon = '" & _TextoSQL(IDPasilloCajon) & "'"
        If IDLadoCajon <> 0 Then strSQL = strSQL & " AND R.IDLadoCajon = " & IDLadoCajon.ToString
        If IDCajon <> 0 Then strSQL = strSQL & " AND R.IDCajon = " & IDCajon.ToString

        ' The sort can be set through CampoOrdena and TipoOrdena. Without them it falls back to
        ' IDRecepcionTransporte.
        strSQL = strSQL & _CadenaOrdena("IDRecepcionTransporte")

        Return strSQL
    End Function

    ''' <summary>
    ''' Records that are ready to leave, defined as a required operation state for each reception
    ''' type. It takes the same optional filters as the general query, except IDEstadoOperacion,
    ''' which is fixed by the type.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXSalir(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        strSQL &= " WHERE 1 = 1"
        If IDRecepcionTransporte <> Nothing Then strSQL = strSQL & " AND IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"
        If IDBodega <> 0 Then strSQL = strSQL & " AND R.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then strSQL = strSQL & " AND R.IDCompania = " & IDCompania.ToString
        ' For a type of 1, 2 or 3, the type is filtered and the paired state is forced: 1 needs
        ' state 2, and 2 or 3 need state 1. A non-zero type outside those values matches no case,
        ' so no type or state condition is added.
        If IDTipoRecepcion <> 0 Then
            Select Case IDTipoRecepcion
                Case TipoRecepcion.Descarga
                    strSQL = strSQL & " AND R.IDTipoRecepcion = " & IDTipoRecepcion.ToString
                    strSQL &= " AND R.IDEstadoOperacion = 2"
                Case TipoRecepcion.Carga
                    strSQL = strSQL & " AND R.IDTipoRecepcion = " & IDTipoRecepcion.ToString
                    strSQL &= " AND R.IDEstadoOperacion = 1"
                Case TipoRecepcion.DescargaCarga
                    strSQL = strSQL & " AND R.IDTipoRecepcion = " & IDTipoRecepcion.ToString
                    strSQL &= " AND R.IDEstadoOperacion = 1"
            End Select
        Else
            ' With no type given, all three pairs are combined with OR in one bracketed group. It
            ' ANDs cleanly with the filters that follow, so a row passes when it matches any one
            ' pair.
            strSQL &= " AND ((R.IDTipoRecepcion = 1"
            strSQL &= " AND R.IDEstadoOperacion = 2)"
            strSQL &= " OR (R.IDTipoRecepcion = 2"
            strSQL &= " AND R.IDEstadoOperacion = 1)"
            strSQL &= " OR (R.IDTipoRecepcion = 3"
            strSQL &= " AND R.IDEstadoOperacion = 1))"
        End If
        ' The remaining optional filters are the same as in the general query. Zero or empty
        ' values are skipped.
        If IDSubTipoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDSubtipoRecepcion = " & IDSubTipoRecepcion.ToString
        If IDEstadoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDEstadoRecepcion = " & IDEstadoRecepcion.ToString
        If IDTipoTransporte <> 0 Then strSQL = strSQL & " AND R.IDTipoTransporte = " & IDTipoTransporte.ToString
        If IDUnidadTransporte <> 0 Then strSQL = strSQL & " AND R.IDUnidadTransporte = " & IDUnidadTransporte.ToString
        If IDCitaTransporte <> Nothing Then strSQL = strSQL & " AND R.IDCitaTransporte = '" & _TextoSQL(IDCitaTransporte) & "'"
        If IDAnden <> 0 Then strSQL = strSQL & " AND R.IDAnden = " & IDAnden.ToString
        If IDAreaCajon <> 0 Then strSQL = strSQL & " AND R.IDAreaCajon = " & IDAreaCajon.ToString
        If IDPasilloCajon <> Nothing Then strSQL = strSQL & " AND R.IDPasilloCajon = '" & _TextoSQL(IDPasilloCajon) & "'"
        If IDLadoCajon <> 0 Then strSQL = strSQL & " AND R.IDLadoCajon = " & IDLadoCajon.ToString
        If IDCajon <> 0 Then strSQL = strSQL & " AND R.IDCajon = " & IDCajon.ToString

        strSQL = strSQL & _CadenaOrdena("IDRecepcionTransporte")

        Return strSQL
    End Function

    ''' <summary>
    ''' Every record linked to one appointment. There is no warehouse or company filter, so records
    ''' from any warehouse can match.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaXCita(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        ' An empty IDCitaTransporte compares with '', which does not match records whose
        ' appointment is NULL.
        strSQL &= " WHERE R.IDCitaTransporte = '" & _TextoSQL(IDCitaTransporte) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' Maps the query option to its builder. cadOuter is passed along to the builders that take it.
    ''' Options without a case here return the string unchanged from its declaration.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As RecepcionTransporte_Class.OpcionConsulta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden
                strSQL = _CreaCadenaSeleccionaXAnden(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXTipoRecepcion
                strSQL = _CreaCadenaSeleccionaXTipoRecepcion(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaAndenXTipoRecepcion
                strSQL = _CreaCadenaSeleccionaAndenXTipoRecepcion()
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAndenOcupado
                strSQL = _CreaCadenaSeleccionaXAndenOcupado(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaTractor
                strSQL = _CreaCadenaSeleccionaXPlacaTractor(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque1
                strSQL = _CreaCadenaSeleccionaXPlacaRemolque1(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque2
                strSQL = _CreaCadenaSeleccionaXPlacaRemolque2(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAccionAndenCajon
                strSQL = _CreaCadenaSeleccionaXAccionAndenCajon(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXSalir
                strSQL = _CreaCadenaSeleccionaXSalir(cadOuter)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita
                strSQL = _CreaCadenaSeleccionaXCita(cadOuter)
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Takes the option as an Integer, so callers pass the enum by its numeric value. CadenaOuter
    ''' is read once and handed to the builder. Execution and error copying follow the shared
    ''' pattern.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim DB As Object, strSQL As String, tbl As DataSet, cadOuter As String

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        '   Creando la Instrucción
        strSQL = _CreaCondicion(OpcionConsulta, cadOuter)

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte", Me.Comando)
        Else
            '   Ejecutando sin transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte")
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return tbl
    End Function

    ''' <summary>
    ''' Reads one record by key, with the full joined column set. This is the query
    ''' _SeleccionaProceso uses for SeleccionaLlave.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object, strSQL As String, tbl As DataSet

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        strSQL = "SELECT R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        ' The key is the only filter. It is left unqualified and resolves to the
        ' RecepcionTransporte column.
        strSQL &= " WHERE IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte", Me.Comando)
        Else
            '   Ejecutando sin transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte")
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return tbl
    End Function

    ''' <summary>
    ''' Search screen query: warehouse and company filters are optional. CampoBusca picks one search
    ''' column, and ValorBusca supplies the text to look for.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object, strSQL As String, tbl As DataSet

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        strSQL = " SELECT R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        strSQL &= " WHERE 1 = 1"
        If IDBodega <> 0 Then strSQL = strSQL & " AND R.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then strSQL = strSQL & " AND R.IDCompania = " & IDCompania.ToString
        ' CampoBusca must hold one of the names that _ComboSeleccion returns. Any other value adds
        ' no search condition, so every record allowed by the warehouse and company filters is
        ' returned.
        Select Case CampoBusca
            Case "IDRecepcionTransporte"
                ' The text searches are prefix matches. For example, ValorBusca "AB1" becomes LIKE
                ' 'AB1%' and finds AB1, AB10 and AB1X.
                strSQL = strSQL & " AND R.IDRecepcionTransporte LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "IDTipoRecepcion"
                ' The type search is an exact match against a quoted value, and SQL converts it to
                ' the numeric column. A non-numeric ValorBusca therefore fails inside the database
                ' and is reported through _Err.
                strSQL = strSQL & " AND R.IDTipoRecepcion = '" & _TextoSQL(ValorBusca) & "'"
            Case "TipoRecepcion"
                ' This searches by the type's catalog name through the TR join, not by its ID.
                strSQL = strSQL & " AND TR.Nombre LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "IDCitaTransporte"
                strSQL = strSQL & " AND R.IDCitaTransporte LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "PlacaTractor"
                strSQL = strSQL & " AND R.PlacaTractor LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "NoEcoTractor"
                strSQL = strSQL & " AND R.NoEcoTractor LIKE '" & _TextoSQL(ValorBusca) & "%'"
        End Select
        strSQL = strSQL & _CadenaOrdena("R.IDRecepcionTransporte")

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte", Me.Comando)
        Else
            '   Ejecutando sin transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte")
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return tbl
    End Function

    ''' <summary>
    ''' Copies the first row of a joined result into the entity properties and the name fields.
    ''' Later rows are ignored. The table must contain every column named here, which is true of the
    ''' full column set that the key, dock and plate queries return.
    ''' </summary>
    Private Sub _AsignaRecepcionTransporte(ByVal TablaDatos As DataTable)
        ' These columns come from non-null joins, so they are read directly without a NULL check.
        IDRecepcionTransporte = TablaDatos.Rows(0).Item("IDRecepcionTransporte")
        IDBodega = TablaDatos.Rows(0).Item("IDBodega")
        _NombreBodega = TablaDatos.Rows(0).Item("NombreBodega")
        IDCompania = TablaDatos.Rows(0).Item("IDCompania")
        _NombreCompania = TablaDatos.Rows(0).Item("NombreCompania")
        IDTipoRecepcion = TablaDatos.Rows(0).Item("IDTipoRecepcion")
        _NombreTipoRecepcion = TablaDatos.Rows(0).Item("NombreTipoRecepcion")
        ' The row column is named IDSubtipoRecepcion. DataTable column lookup ignores letter case
        ' when there is no exact-case match, so this name still resolves.
        IDSubTipoRecepcion = TablaDatos.Rows(0).Item("IDSubTipoRecepcion")
        _NombreSubtipoRecepcion = TablaDatos.Rows(0).Item("NombreSubtipoRecepcion")
        IDEstadoRecepcion = TablaDatos.Rows(0).Item("IDEstadoRecepcion")
        _NombreEstadoRecepcion = TablaDatos.Rows(0).Item("NombreEstadoRecepcion")
        IDEstadoOperacion = TablaDatos.Rows(0).Item("IDEstadoOperacion")
        _NombreEstadoOperacion = TablaDatos.Rows(0).Item("NombreEstadoOperacion")
        ' A NULL in the database becomes Nothing, which a numeric property stores as 0 and a
        ' string property stores as Nothing. This mirrors the write rule, so a NULL dock is read
        ' as 0 and written back as NULL. IIf reads Item even for NULL, which returns DBNull
        ' without raising an error.
        IDTipoTransporte = IIf(TablaDatos.Rows(0).IsNull("IDTipoTransporte"), Nothing, TablaDatos.Rows(0).Item("IDTipoTransporte"))
        _NombreTipoTransporte = IIf(TablaDatos.Rows(0).IsNull("NombreTipoTransporte"), Nothing, TablaDatos.Rows(0).Item("NombreTipoTransporte"))
        IDUnidadTransporte = IIf(TablaDatos.Rows(0).IsNull("IDUnidadTransporte"), Nothing, TablaDatos.Rows(0).Item("IDUnidadTransporte"))
        _NombreUnidadTransporte = IIf(TablaDatos.Rows(0).IsNull("NombreUnidadTransporte"), Nothing, TablaDatos.Rows(0).Item("NombreUnidadTransporte"))
        IDCitaTransporte = IIf(TablaDatos.Rows(0).IsNull("IDCitaTransporte"), Nothing, TablaDatos.Rows(0).Item("IDCitaTransporte"))
        IDAnden = IIf(TablaDatos.Rows(0).IsNull("IDAnden"), Nothing, TablaDatos.Rows(0).Item("IDAnden"))
        _NombreAnden = IIf(TablaDatos.Rows(0).IsNull("NombreAnden"), Nothing, TablaDatos.Rows(0).Item("NombreAnden"))
        IDAreaCajon = IIf(TablaDatos.Rows(0).IsNull("IDAreaCajon"), Nothing, TablaDatos.Rows(0).Item("IDAreaCajon"))
        _NombreAreaCajon = IIf(TablaDatos.Rows(0).IsNull("NombreAreaCajon"), Nothing, TablaDatos.Rows(0).Item("NombreAreaCajon"))
        IDPasilloCajon = IIf(TablaDatos.Rows(0).IsNull("IDPasilloCajon"), Nothing, TablaDatos.Rows(0).Item("IDPasilloCajon"))
        _NombrePasilloCajon = IIf(TablaDatos.Rows(0).IsNull("NombrePasilloCajon"), Nothing, TablaDatos.Rows(0).Item("NombrePasilloCajon"))
        IDLadoCajon = IIf(TablaDatos.Rows(0).IsNull("IDLadoCajon"), Nothing, TablaDatos.Rows(0).Item("IDLadoCajon"))
        IDCajon = IIf(TablaDatos.Rows(0).IsNull("IDCajon"), Nothing, TablaDatos.Rows(0).Item("IDCajon"))
        NombreOperador = IIf(TablaDatos.Rows(0).IsNull("NombreOperador"), Nothing, TablaDatos.Rows(0).Item("NombreOperador"))
        ' A NULL weight becomes 0 here. _Agrega and _Modifica write 0 back as NULL, so reading and
        ' saving a record keeps the weight empty.
        Peso = IIf(TablaDatos.Rows(0).IsNull("Peso"), Nothing, TablaDatos.Rows(0).Item("Peso"))
        PlacaTractor = IIf(TablaDatos.Rows(0).IsNull("PlacaTractor"), Nothing, TablaDatos.Rows(0).Item("PlacaTractor"))
        PlacaRemolque1 = IIf(TablaDatos.Rows(0).IsNull("PlacaRemolque1"), Nothing, TablaDatos.Rows(0).Item("PlacaRemolque1"))
        PlacaRemolque2 = IIf(TablaDatos.Rows(0).IsNull("PlacaRemolque2"), Nothing, TablaDatos.Rows(0).Item("PlacaRemolque2"))
        NoEcoTractor = IIf(TablaDatos.Rows(0).IsNull("NoEcoTractor"), Nothing, TablaDatos.Rows(0).Item("NoEcoTractor"))
        NoEcoRemolque1 = IIf(TablaDatos.Rows(0).IsNull("NoEcoRemolque1"), Nothing, TablaDatos.Rows(0).Item("NoEcoRemolque1"))
        NoEcoRemolque2 = IIf(TablaDatos.Rows(0).IsNull("NoEcoRemolque2"), Nothing, TablaDatos.Rows(0).Item("NoEcoRemolque2"))
        Observacion = IIf(TablaDatos.Rows(0).IsNull("Observacion"), Nothing, TablaDatos.Rows(0).Item("Observacion"))
        Nota1 = IIf(TablaDatos.Rows(0).IsNull("Nota1"), Nothing, TablaDatos.Rows(0).Item("Nota1"))
        Nota2 = IIf(TablaDatos.Rows(0).IsNull("Nota2"), Nothing, TablaDatos.Rows(0).Item("Nota2"))
    End Sub

    ''' <summary>
    ''' Runs the chosen query and loads its first row into this instance. Use it when the caller
    ''' needs one record's fields rather than a DataSet. On success _Err is False and the properties
    ''' hold that record.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As RecepcionTransporte_Class.OpcionConsulta)
        Dim dtsRecepcionTransporte As DataSet, tblRecepcionTransporte As DataTable

        ' Only the key, dock, occupied-dock, three plate and appointment options have a case here.
        ' The key option is the only one that goes to _SeleccionaLlave; the others go through
        ' _Selecciona.
        Select Case OpcionConsulta
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave
                dtsRecepcionTransporte = _SeleccionaLlave()
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden
                dtsRecepcionTransporte = _Selecciona(OpcionConsulta)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAndenOcupado
                dtsRecepcionTransporte = _Selecciona(OpcionConsulta)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaTractor
                dtsRecepcionTransporte = _Selecciona(OpcionConsulta)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque1
                dtsRecepcionTransporte = _Selecciona(OpcionConsulta)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque2
                dtsRecepcionTransporte = _Selecciona(OpcionConsulta)
            Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita
                dtsRecepcionTransporte = _Selecciona(OpcionConsulta)
        End Select

        ' A database error leaves the properties untouched, and the caller sees the data layer's
        ' message in _ErrorStr.
        If _Err = False Then
            tblRecepcionTransporte = dtsRecepcionTransporte.Tables(0)
            ' When several rows match, as can happen with a plate, dock or appointment, only the
            ' first row is loaded. The plate queries have no ORDER BY, so the database decides
            ' which row comes first.
            If tblRecepcionTransporte.Rows.Count > 0 Then
                _AsignaRecepcionTransporte(tblRecepcionTransporte)
            Else
                ' Zero rows counts as an error. _ErrorStr names the option's search values so the
                ' caller can report what was missing.
                _Err = True
                Select Case OpcionConsulta
                    Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDRecepcionTransporte " & IDRecepcionTransporte
                    Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDBodega, IDAnden " & IDBodega.ToString & "," & IDAnden
                    Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAndenOcupado
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDBodega, IDAnden " & IDBodega.ToString & "," & IDAnden
                    Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaTractor
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para la PlacaTractor" & PlacaTractor
                    Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque1
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para la PlacaRemolque1 " & PlacaRemolque1
                    Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque2
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para la PlacaRemolque2 " & PlacaRemolque2
                    Case RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDCitaTransporte " & IDCitaTransporte
                End Select
            End If
        End If

        ' The DataSet and table are released here, after the values have been copied into the
        ' properties, so nothing returned to the caller depends on them.
        If dtsRecepcionTransporte Is Nothing = False Then
            dtsRecepcionTransporte.Dispose()
            dtsRecepcionTransporte = Nothing
        End If
        If tblRecepcionTransporte Is Nothing = False Then
            tblRecepcionTransporte.Dispose()
            tblRecepcionTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns every record matching each non-zero or non-empty property, with the full column set.
    ''' The sort can be set, with IDRecepcionTransporte as the default. Reset properties left over
    ''' from earlier loads before calling, since any value still set becomes a filter.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB As Object, strSQL As String, tbl As DataSet

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")

        '   Creando la Instrucción
        strSQL = " SELECT R.IDRecepcionTransporte, R.IDBodega, B.Nombre AS NombreBodega, R.IDCompania, C.Nombre AS NombreCompania, R.IDTipoRecepcion, "
        strSQL &= " TR.Nombre AS NombreTipoRecepcion, R.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, R.IDEstadoRecepcion, "
        strSQL &= " ER.Nombre AS NombreEstadoRecepcion, R.IDEstadoOperacion, EO.Nombre AS NombreEstadoOperacion, R.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, "
        strSQL &= " R.IDUnidadTransporte, UT.Nombre AS NombreUnidadTransporte, R.IDCitaTransporte, R.IDAnden, A.Nombre AS NombreAnden, R.IDAreaCajon, "
        strSQL &= " AC.Nombre AS NombreAreaCajon, R.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, R.IDLadoCajon, R.IDCajon, R.NombreOperador, R.Peso, R.PlacaTractor, "
        strSQL &= " R.PlacaRemolque1, R.PlacaRemolque2, R.NoEcoTractor, R.NoEcoRemolque1, R.NoEcoRemolque2, R.Observacion, R.Nota1, R.Nota2"
        strSQL &= " FROM RecepcionTransporte AS R INNER JOIN"
        strSQL &= " Bodega AS B ON R.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON R.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TR ON R.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON R.IDTipoRecepcion = STRec.IDTipoRecepcion AND R.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON R.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON R.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON R.IDBodega = A.IDBodega AND R.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON R.IDBodega = AC.IDBodega AND R.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON R.IDBodega = PC.IDBodega AND R.IDAreaCajon = PC.IDAreaCajon AND R.IDPasilloCajon = PC.IDPasilloCajon"
        strSQL &= " WHERE 1 = 1"
        ' The key filter is unqualified. It resolves to the RecepcionTransporte column because no
        ' joined table has a column with that name.
        If IDRecepcionTransporte <> Nothing Then strSQL = strSQL & " AND IDRecepcionTransporte = '" & _TextoSQL(IDRecepcionTransporte) & "'"
        If IDBodega <> 0 Then strSQL = strSQL & " AND R.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then strSQL = strSQL & " AND R.IDCompania = " & IDCompania.ToString
        If IDTipoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDTipoRecepcion = " & IDTipoRecepcion.ToString
        If IDSubTipoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDSubtipoRecepcion = " & IDSubTipoRecepcion.ToString
        If IDEstadoRecepcion <> 0 Then strSQL = strSQL & " AND R.IDEstadoRecepcion = " & IDEstadoRecepcion.ToString
        If IDEstadoOperacion <> 0 Then strSQL = strSQL & " AND R.IDEstadoOperacion = " & IDEstadoOperacion.ToString
        If IDTipoTransporte <> 0 Then strSQL = strSQL & " AND R.IDTipoTransporte = " & IDTipoTransporte.ToString
        If IDUnidadTransporte <> 0 Then strSQL = strSQL & " AND R.IDUnidadTransporte = " & IDUnidadTransporte.ToString
        If IDCitaTransporte <> Nothing Then strSQL = strSQL & " AND R.IDCitaTransporte = '" & _TextoSQL(IDCitaTransporte) & "'"
        If IDAnden <> 0 Then strSQL = strSQL & " AND R.IDAnden = " & IDAnden.ToString
        If IDAreaCajon <> 0 Then strSQL = strSQL & " AND R.IDAreaCajon = " & IDAreaCajon.ToString
        If IDPasilloCajon <> Nothing Then strSQL = strSQL & " AND R.IDPasilloCajon = '" & _TextoSQL(IDPasilloCajon) & "'"
        If IDLadoCajon <> 0 Then strSQL = strSQL & " AND R.IDLadoCajon = " & IDLadoCajon.ToString
        If IDCajon <> 0 Then strSQL = strSQL & " AND R.IDCajon = " & IDCajon.ToString

        ' The default sort column is unqualified. Only RecepcionTransporte has it among the joined
        ' tables, so it resolves the same way as the key filter.
        strSQL = strSQL & _CadenaOrdena("IDRecepcionTransporte")

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte", Me.Comando)
        Else
            '   Ejecutando sin transacción
            tbl = DB.SeleccionaDB(strSQL, "RecepcionTransporte")
        End If

        '   Verificando errores
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return tbl
    End Function

    ''' <summary>
    ''' The ordinals 0 to 5 follow the order of the first six entries in the list passed by
    ''' ComboBusqueda, so a drop-down index can be passed straight to ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRecepcionTransporte
        IDTipoRecepcion
        TipoRecepcion
        IDCitaTransporte
        PlacasTractor
        NoEcoTractor
    End Enum

    ''' <summary>
    ''' Turns a drop-down index into the CampoBusca name that _SeleccionaBusca expects. For example,
    ''' index 4 gives "PlacaTractor". Any value without a case, such as 6, leaves sCampo unassigned,
    ''' so Nothing is returned and the search adds no filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim sCampo As String

        Select Case Seleccion
            Case TipoBusqueda.IDRecepcionTransporte
                sCampo = "IDRecepcionTransporte"
            Case TipoBusqueda.IDTipoRecepcion
                sCampo = "IDTipoRecepcion"
            Case TipoBusqueda.TipoRecepcion
                sCampo = "TipoRecepcion"
            Case TipoBusqueda.IDCitaTransporte
                sCampo = "IDCitaTransporte"
            Case TipoBusqueda.PlacasTractor
                ' The returned name is "PlacaTractor", matching the Case in _SeleccionaBusca, even
                ' though this member is named PlacasTractor.
                sCampo = "PlacaTractor"
            Case TipoBusqueda.NoEcoTractor
                sCampo = "NoEcoTractor"
        End Select

        Return sCampo
    End Function

    ''' <summary>
    ''' The reception-type codes tested in _CreaCadenaSeleccionaXSalir. The literals 1, 2 and 3 in
    ''' its else-branch use the same numbers.
    ''' </summary>
    Private Enum TipoRecepcion
        Descarga = 1
        Carga = 2
        DescargaCarga = 3
    End Enum

    ''' <summary>
    ''' Enumeración para la cuenta por condición.
    ''' </summary>
    Public Enum OpcionCuenta
        ''' <summary>
        ''' Each count option matches a query option with the same filter. Callers can count
        ''' matching rows before loading one, as SeleccionaProcesoPorPlacas does.
        ''' </summary>
        CuentaPorLlave
        CuentaPorAnden
        CuentaRecepcionPorTipoRecepcion
        CuentaAndenPorTipoRecepcion
        CuentaPorAndenOcupado
        CuentaPorCajonOcupado
        CuentaPorPlacaTractor
        CuentaPorPlacaRemolque1
        CuentaPorPlacaRemolque2
        CuentaPorCita
    End Enum

    ''' <summary>
    ''' Llena la cadena SQL acuerde a condiciones establecidas por el usuario
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim strSQL As String

        ' Counts rows with the current key: 0 means the key is free and 1 means it exists. Every
        ' count query names its result nRegistros, which _CuentaPorCondicion reads.
        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDRecepcionTransporte = '" & _TextoSQL(Me.IDRecepcionTransporte) & "'"

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorAnden() As String
        Dim strSQL As String

        ' Counts every record on one dock of one warehouse, with no transport-class filter, unlike
        ' the occupied-dock count.
        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDBodega = " & Me.IDBodega.ToString & _
                 " AND IDAnden = " & Me.IDAnden.ToString

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorTipoRecepcion() As String
        Dim strSQL As String

        ' Counts the records of one warehouse, company and reception type, matching the scope of
        ' _CreaCadenaSeleccionaXTipoRecepcion.
        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDBodega = " & Me.IDBodega.ToString & _
                 " AND IDCompania = " & Me.IDCompania.ToString & _
                 " AND IDTipoRecepcion = " & Me.IDTipoRecepcion.ToString

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaAndenPorTipoRecepcion() As String
        Dim strSQL As String

        ' Adds IS NOT NULL on the dock, so only records that have a dock are counted. The dock
        ' list query applies the same limit through its INNER JOINs.
        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDBodega = " & Me.IDBodega.ToString & _
                 " AND IDCompania = " & Me.IDCompania.ToString & _
                 " AND IDTipoRecepcion = " & Me.IDTipoRecepcion.ToString & _
                 " AND IDAnden IS NOT NULL"

        Return strSQL
    End Function


    Private Function _CreaCadenaCuentaPorAndenOcupado(ByVal cadOuter As String) As String
        Dim strSQL As String

        ' The INNER JOIN to TipoTransporte and the class condition together leave out records with
        ' no transport type or with class 1. This gives the same filtering as the occupied-dock
        ' query.
        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte AS R INNER JOIN" & _
                 " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN" & _
                 " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte" & _
                 " WHERE TT.IDClaseTipoTransporte <> 1" & _
                 " AND R.IDBodega = " & Me.IDBodega.ToString & _
                 " AND R.IDAnden = " & Me.IDAnden.ToString

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorCajonOcupado(ByVal cadOuter As String) As String
        Dim strSQL As String

        ' Counts records at one exact box position whose transport class is not 1. The aisle is
        ' compared as quoted text, like in the occupied-box query.
        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte AS R INNER JOIN" & _
                 " TipoTransporte AS TT ON R.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN" & _
                 " UnidadTransporte AS UT ON R.IDUnidadTransporte = UT.IDUnidadTransporte" & _
                 " WHERE TT.IDClaseTipoTransporte <> 1" & _
                 " AND R.IDBodega = " & Me.IDBodega.ToString & _
                 " AND R.IDAreaCajon = " & Me.IDAreaCajon.ToString & _
                 " AND R.IDPasilloCajon = '" & _TextoSQL(Me.IDPasilloCajon) & "'" & _
                 " AND R.IDLadoCajon = " & Me.IDLadoCajon.ToString & _
                 " AND R.IDCajon = " & Me.IDCajon.ToString

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorPlacaTractor() As String
        Dim strSQL As String

        ' Exact tractor-plate count within one warehouse. CuentaPorPlacas and
        ' SeleccionaProcesoPorPlacas run this first.
        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDBodega = " & Me.IDBodega.ToString & _
                 " AND PlacaTractor = '" & _TextoSQL(Me.PlacaTractor) & "'"

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorPlacaRemolque1() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDBodega = " & Me.IDBodega.ToString & _
                 " AND PlacaRemolque1 = '" & _TextoSQL(Me.PlacaRemolque1) & "'"

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorPlacaRemolque2() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDBodega = " & Me.IDBodega.ToString & _
                 " AND PlacaRemolque2 = '" & _TextoSQL(Me.PlacaRemolque2) & "'"

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorCita() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) AS nRegistros" & _
                 " FROM RecepcionTransporte" & _
                 " WHERE IDCitaTransporte = '" & _TextoSQL(IDCitaTransporte) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' Maps the count option to its SQL. All ten options have a case, and cadOuter is only handed
    ''' to the occupied-dock and occupied-box builders.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As RecepcionTransporte_Class.OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String

        '   Creando la Instrucción
        Select Case OpcionCuenta
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorLlave
                strSQL = _CreaCadenaCuentaPorLlave()
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden
                strSQL = _CreaCadenaCuentaPorAnden()
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaRecepcionPorTipoRecepcion
                strSQL = _CreaCadenaCuentaPorTipoRecepcion()
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaAndenPorTipoRecepcion
                strSQL = _CreaCadenaCuentaAndenPorTipoRecepcion()
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorAndenOcupado
                strSQL = _CreaCadenaCuentaPorAndenOcupado(cadOuter)
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorCajonOcupado
                strSQL = _CreaCadenaCuentaPorCajonOcupado(cadOuter)
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaTractor
                strSQL = _CreaCadenaCuentaPorPlacaTractor()
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaRemolque1
                strSQL = _CreaCadenaCuentaPorPlacaRemolque1()
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaRemolque2
                strSQL = _CreaCadenaCuentaPorPlacaRemolque2()
            Case RecepcionTransporte_Class.OpcionCuenta.CuentaPorCita
                strSQL = _CreaCadenaCuentaPorCita()
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Permite mandar la sentencia cuenta de acuerdo a una condición establecida por el usuario.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As RecepcionTransporte_Class.OpcionCuenta) As Double
        ' Starts at 0, so a failed query or an empty result returns 0. Callers must test _Err to
        ' tell a real zero from a failure.
        Dim nRegistros As Integer = 0
        Dim DB As Object, strSQL As String, dtsTemporal As DataSet, tblTemporal As DataTable, cadOuter As String

        '   Creando el Objeto de Acceso a Datos
        DB = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        '   Creando la Instrucción
        strSQL &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        '   Ejecutando la instrucción
        If _EsTransaccion = True Then
            '   Ejecutando bajo una transacción
            dtsTemporal = DB.SeleccionaDB(strSQL, "RecepcionTransporte", Me.Comando)
        Else
            '   Ejecutando sin transacción
            dtsTemporal = DB.SeleccionaDB(strSQL, "RecepcionTransporte")
        End If

        ' _Err and _ErrorStr are copied from DB, as in the other methods.
        Me._Err = DB.Err
        Me._ErrorStr = DB.ErrorStr
        ' DB.err resolves to the same member as DB.Err, because late-bound member lookup in VB
        ' ignores letter case.
        If Not DB.err Then
            tblTemporal = dtsTemporal.Tables(0)
            If tblTemporal.Rows.Count > 0 Then
                ' Count(*) always returns one row that is never NULL, so this reads the count
                ' itself. The value is then widened to Double on return.
                nRegistros = IIf(tblTemporal.Rows(0).IsNull("nRegistros"), Nothing, tblTemporal.Rows(0).Item("nRegistros"))
            End If
        End If

        If dtsTemporal Is Nothing = False Then
            dtsTemporal.Dispose()
            dtsTemporal = Nothing
        End If
        If tblTemporal Is Nothing = False Then
            tblTemporal.Dispose()
            tblTemporal = Nothing
        End If

        Return nRegistros
    End Function

    ''' <summary>
    ''' Define las propiedades de la tabla de Clase para Agregar un Registro
    ''' </summary>
    Public Sub Agrega()
        ' Inserts the record described by the current properties. Test _Err afterwards.
        _Agrega()
    End Sub

    Public Sub Elimina()
        ' Deletes the record whose key is in IDRecepcionTransporte.
        _Elimina()
    End Sub

    Public Sub Modifica(ByVal OpcionModifica As RecepcionTransporte_Class.TipoModificacion)
        ' Writes only the column group named by OpcionModifica; the rest of the row is not
        ' touched.
        _Modifica(OpcionModifica)
    End Sub

    Public Sub Modifica()
        ' Rewrites every non-key column from the current properties.
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        ' Returns the list filtered only by warehouse and company, with the optional sort.
        Return _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As RecepcionTransporte_Class.OpcionConsulta) As DataSet
        ' The enum is passed to the private overload as its Integer value.
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As RecepcionTransporte_Class.OpcionConsulta)
        ' Loads one record into the properties. Read _Err before trusting the property values.
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        '   Define las propiedades de la tabla de Clase para Buscar un conjunto de Registros
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The comma-separated list is handed to the inherited _ComboBusqueda. Its first six
        ' entries line up with the TipoBusqueda ordinals that ComboSeleccion maps back to field
        ' names.
        Me._ComboBusqueda("IDRecepcionTransporte, IDTipoRecepcion, TipoRecepcion, IDCitaTransporte, PlacasTractor, NoEcoTractor, IDDocumentoIngreso", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Use the returned name as CampoBusca before calling SeleccionaBusca.
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As RecepcionTransporte_Class.OpcionCuenta) As Double
        ' Returns the number of rows that match the chosen condition, or 0 if the query fails;
        ' check _Err.
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Cuenta la existencia de placas en la entidad
    ''' </summary>
    ''' <param name="lIDBodega">Id de la bodega</param>
    ''' <param name="sPlacas">Placas a buscar</param>
    ''' <returns>Regresa el numero de veces que encuentra las placas</returns>
    Public Function CuentaPorPlacas(ByVal lIDBodega As Long, ByVal sPlacas As String) As Double
        Dim lCuenta As Integer

        ' This overwrites IDBodega and PlacaTractor on the instance, and may later overwrite
        ' PlacaRemolque1 and PlacaRemolque2. Any record already loaded is left with these values
        ' mixed in.
        Me.IDBodega = lIDBodega
        Me.PlacaTractor = sPlacas
        lCuenta = Me._CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaTractor)

        ' The plate is tried as tractor, then trailer 1, then trailer 2, and the search stops at
        ' the first non-zero count. For example, 0 as tractor and 2 as trailer 1 returns 2 without
        ' querying trailer 2. If a query fails, _Err is set and the later queries are skipped.
        If lCuenta = Nothing AndAlso Me._Err = False Then
            Me.PlacaRemolque1 = sPlacas
            lCuenta = Me._CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaRemolque1)
            If Me._Err = False Then
                If lCuenta = Nothing Then
                    Me.PlacaRemolque2 = sPlacas
                    ' The last step runs only when both earlier counts were 0 without error. Its
                    ' result, zero or not, is returned as it stands.
                    lCuenta = Me._CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaRemolque2)
                End If
            End If
        End If

        ' Only the first column where the plate appears is counted. A plate that appears as a
        ' tractor plate and also as a trailer plate reports only the tractor count.
        Return lCuenta
    End Function

    ''' <summary>
    ''' Finds the first plate column that holds sPlacas in the warehouse, tried in the order
    ''' tractor, trailer 1, trailer 2. It then loads the first matching record into the properties
    ''' with _SeleccionaProceso.
    ''' </summary>
    Public Sub SeleccionaProcesoPorPlacas(ByVal lIDBodega As Long, ByVal sPlacas As String)
        Dim lCuenta As Integer

        Me.IDBodega = lIDBodega
        Me.PlacaTractor = sPlacas
        lCuenta = Me._CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaTractor)

        ' A count that fails returns 0, so the search moves on to the next plate column. _Err then
        ' reflects only the last query that ran.
        If lCuenta > 0 Then
            Me._SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaTractor)
        Else
            Me.PlacaRemolque1 = sPlacas
            ' Setting PlacaRemolque1 only now keeps the earlier tractor count independent of it.
            ' The trailer-1 query reads only this property and IDBodega.
            lCuenta = Me._CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaRemolque1)
            If lCuenta > 0 Then
                Me._SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque1)
            Else
                Me.PlacaRemolque2 = sPlacas
                lCuenta = Me._CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorPlacaRemolque2)
                If lCuenta > 0 Then
                    Me._SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXPlacaRemolque2)
                Else
                    ' A plate found in none of the three columns is an error. The message appends
                    ' PlacaTractor, which holds sPlacas here.
                    Me._Err = True
                    Me._ErrorStr = "Falta información en la entidad RecepcionTransporte para la Placa" & PlacaTractor
                End If
            End If
        End If
    End Sub

End Class
