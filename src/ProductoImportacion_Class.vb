' Reads, updates and deletes rows of the ProductoImportacion table on the strConnInterfaz
' connection, building each SQL statement from this object's own property values. A caller first
' sets the key, state and date properties, then calls Elimina, Modifica or Selecciona. Each of
' these passes straight to a private method that composes the SQL text, runs it through the object
' returned by TipoDB, and copies that object's Err and ErrorStr onto this instance. In Modifica,
' IDEstadoInterfaz is the state written, while IDEstadoInterfazCondicion is the state matched.
' FechaHora acts either as a cutoff or as the new timestamp, depending on the chosen enum.
' Selecciona shapes its column list from the strProyecto application setting, and it accepts a
' caller-supplied sort only after _OrdenValido checks it against a fixed column list.
Imports System.Web.UI.WebControls
Imports System.Configuration

''' <summary>
''' Relies on TipoDB, FormateaFecha, FormateaFechaHora, nDECIMALES, CampoOrdena and TipoOrdena, none
''' of which are declared here, and on the inherited _Err and _ErrorStr, which every database method
''' overwrites so the caller can check the outcome right after each call.
''' </summary>
Public Class ProductoImportacion_Class
    '---------------------------------------------------------------------------------------------------------
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Selects the UPDATE shape built by _CreaCadenaModificacion; every value writes this object's
    ''' IDEstadoInterfaz, and the values differ only in which rows they filter and whether DateTime
    ''' is also set.
    ''' </summary>
    Public Enum TipoModificacion
        CancelaProductoAntiguo = 0
        'USADO PARA INDICARLE A LA TABLA EL VALOR ANTERIOR DE LOS PRODUCTOS PARA QUE NOS REGRESEN SUS ATRIBUTOS LOS CUALES TENEMOS QUE COMPARAR
        '(SE EXTRAEN LOS PRODUCTOS QUE SE ENCUENTRAN CON ESTADO EN PROCESO "1" O TRANSITO "4")
        CondicionEstadoInterfaz = 1
        'USADO PARA ACTUALIZAR EL ESTADO DE INTERFAZ CUANDO NOS BASTA EL ESTADO PARA DEFINIR EL CONTENIDO DE LA MODIFICACION
        CondicionCiaProdEdoIntFecha = 2
        'USADO PARA ACTUALIZAR EL ESTADO DE INTERFAZ Y LA FECHA CUANDO NOS BASTAN LA COMPAÑIA, EL PRODUCTO, EL ESTADO Y LA FECHA
        'PARA DEFINIR EL CONTENIDO DE LA MODIFICACIÓN
    End Enum
    ''' <summary>
    ''' Selects the WHERE clause built by _CreaCadenaEliminacion: CondicionEstadoInterfaz removes
    ''' rows whose state equals IDEstadoInterfazCondicion, and CondicionFecha removes rows whose
    ''' DateTime column is earlier than FechaHora.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz = 0
        CondicionFecha = 1
    End Enum
    '---------------------------------------------------------------------------------------------------------
    Private _IDCompania As Long                                        'COMPLEMENTO DE LLAVE
    Private _IDProducto As String                                      'LLAVE PRIMARIA
    Private _IDTipoProducto As String                                  'NO USADO
    Private _IDDivisionProducto As String                              'NO USADO
    Private _IDGrupoProducto As String                                 'NO USADO
    Private _IDFamiliaProducto As String                               'NO USADO
    Private _IDLineaVenta As String                                    'NO USADO
    Private _IDUnidadProducto As String                                'NO USADO
    Private _IDDefinicionAlmacenaje As Integer                         'NO USADO
    Private _IDCaducidad As Integer                                    'NO USADO
    Private _IDRotacionABC As Integer                                  'NO USADO
    Private _IDUnidadCubicacion As Integer                             'NO USADO
    Private _Nombre As String                                          'NO USADO
    Private _Peso As Double                                            'NO USADO
    Private _Largo As Double                                           'NO USADO
    Private _Ancho As Double                                           'NO USADO
    Private _Alto As Double                                            'NO USADO
    Private _Volumen As Double                                         'NO USADO
    Private _CostoUnitario As Double                                   'NO USADO
    Private _CostoAlmacen As Double                                    'NO USADO
    Private _PesoPieza As Double                                       'NO USADO
    Private _LargoPieza As Double                                      'NO USADO
    Private _AnchoPieza As Double                                      'NO USADO
    Private _AltoPieza As Double                                       'NO USADO
    Private _VolumenPieza As Double                                    'NO USADO
    Private _EAN13 As String                                           'NO USADO
    Private _UPC128 As String                                          'NO USADO
    Private _DUN14 As String                                           'NO USADO
    Private _SeEmpaca As String                                        'NO USADO
    Private _Etiqueta As String                                        'NO USADO
    Private _Leyenda As String                                         'NO USADO
    Private _Observacion As String                                     'NO USADO
    Private _Nota1 As String                                           'NO USADO
    Private _Nota2 As String                                           'NO USADO
    Private _IDTipoAfectacion As String                                'NO USADO
    ''' <summary>
    ''' The state written by every Modifica case; Selecciona and Elimina never read it.
    ''' </summary>
    Private _IDEstadoInterfaz As Integer                               'COMPLEMENTO DE LLAVE
    ''' <summary>
    ''' The state matched in WHERE clauses by Selecciona, by Elimina with CondicionEstadoInterfaz
    ''' and by the last two Modifica cases.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer                      'NO USADO
    ''' <summary>
    ''' Cutoff for Elimina with CondicionFecha and for CancelaProductoAntiguo, and the new DateTime
    ''' value written by CondicionCiaProdEdoIntFecha.
    ''' </summary>
    Private _FechaHora As DateTime                                     'COMPLEMENTO DE LLAVE
    ''' <summary>
    ''' Inclusive lower bound of the DateTime range matched by CondicionCiaProdEdoIntFecha;
    ''' FechaHoraFinal is the matching upper bound.
    ''' </summary>
    Private _FechaHoraInicial As DateTime                              'NO USADO
    Private _FechaHoraFinal As DateTime                                'NO USADO
    Private _ProductoActivo As String                                  'USADO EN LA INTEGRACION DE LOS PRODUCTOS DIFERENTES DE LA NORMAL PARA INDICAR QUE EL PRODUCTO NORMAL ESTA FUERA DE SERVICIO
    '---------------------------------------------------------------------------------------------------------
    Public Property IDCompania() As Long
     
        Get
            IDCompania = _IDCompania


        End Get
        Set(ByVal Value As Long)


            _IDCompania = Value

        End Set
    End Property 

    ''' <summary>
    ''' Only the CondicionCiaProdEdoIntFecha update reads this, embedding it in quotes with each
    ''' apostrophe doubled.
    ''' </summary>
    Public Property IDProducto() As String
     
        Get
            IDProducto = _IDProducto


        End Get
        Set(ByVal Value As String)


            _IDProducto = Value

        End Set
    End Property 

    Public Property IDTipoProducto() As String
     
        Get
            IDTipoProducto = _IDTipoProducto


        End Get
        Set(ByVal Value As String)


            _IDTipoProducto = Value

        End Set
    End Property 

    Public Property IDDivisionProducto() As String
     
        Get
            IDDivisionProducto = _IDDivisionProducto


        End Get
        Set(ByVal Value As String)


            _IDDivisionProducto = Value

        End Set
    End Property 

    Public Property IDGrupoProducto() As String
     
        Get
            IDGrupoProducto = _IDGrupoProducto


        End Get
        Set(ByVal Value As String)


            _IDGrupoProducto = Value

        End Set
    End Property 

    Public Property IDFamiliaProducto() As String
     
        Get
            IDFamiliaProducto = _IDFamiliaProducto


        End Get
        Set(ByVal Value As String)


            _IDFamiliaProducto = Value

        End Set
    End Property 

    Public Property IDLineaVenta() As String
     
        Get
            IDLineaVenta = _IDLineaVenta


        End Get
        Set(ByVal Value As String)


            _IDLineaVenta = Value

        End Set
    End Property 

    Public Property IDUnidadProducto() As String
     
        Get
            IDUnidadProducto = _IDUnidadProducto


        End Get
        Set(ByVal Value As String)


            _IDUnidadProducto = Value

        End Set
    End Property 

    Public Property IDDefinicionAlmacenaje() As Integer
     
        Get
            IDDefinicionAlmacenaje = _IDDefinicionAlmacenaje


        End Get
        Set(ByVal Value As Integer)


            _IDDefinicionAlmacenaje = Value

        End Set
    End Property 

    Public Property IDCaducidad() As Integer
     
        Get
            IDCaducidad = _IDCaducidad


        End Get
        Set(ByVal Value As Integer)


            _IDCaducidad = Value

        End Set
    End Property 

    Public Property IDRotacionABC() As Integer
     
        Get
            IDRotacionABC = _IDRotacionABC


        End Get
        Set(ByVal Value As Integer)


            _IDRotacionABC = Value

        End Set
    End Property 

    Public Property IDUnidadCubicacion() As Integer
     
        Get
            IDUnidadCubicacion = _IDUnidadCubicacion


        End Get
        Set(ByVal Value As Integer)


            _IDUnidadCubicacion = Value

        End Set
    End Property 

    Public Property Nombre() As String
     
        Get
            Nombre = _Nombre


        End Get
        Set(ByVal Value As String)


            _Nombre = Value

        End Set
    End Property 

    ''' <summary>
    ''' Rounds to nDECIMALES on both set and get; Math.Round uses banker's rounding, so with
    ''' nDECIMALES of 0 a value of 2.5 is stored as 2 and 3.5 as 4. The other Double properties
    ''' below follow the same pattern.
    ''' </summary>
    Public Property Peso() As Double
     
        Get
            Peso = Math.Round(_Peso, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _Peso = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property Largo() As Double
     
        Get
            Largo = Math.Round(_Largo, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _Largo = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property Ancho() As Double
     
        Get
            Ancho = Math.Round(_Ancho, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _Ancho = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property Alto() As Double
     
        Get
            Alto = Math.Round(_Alto, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _Alto = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property Volumen() As Double
     
        Get
            Volumen = Math.Round(_Volumen, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _Volumen = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property CostoUnitario() As Double
     
        Get
            CostoUnitario = Math.Round(_CostoUnitario, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _CostoUnitario = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property CostoAlmacen() As Double
     
        Get
            CostoAlmacen = Math.Round(_CostoAlmacen, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _CostoAlmacen = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property PesoPieza() As Double
     
        Get
            PesoPieza = Math.Round(_PesoPieza, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _PesoPieza = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property LargoPieza() As Double
     
        Get
            LargoPieza = Math.Round(_LargoPieza, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _LargoPieza = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property AnchoPieza() As Double
     
        Get
            AnchoPieza = Math.Round(_AnchoPieza, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _AnchoPieza = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property AltoPieza() As Double
     
        Get
            AltoPieza = Math.Round(_AltoPieza, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _AltoPieza = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property VolumenPieza() As Double
     
        Get
            VolumenPieza = Math.Round(_VolumenPieza, nDECIMALES)


        End Get
        Set(ByVal Value As Double)


            _VolumenPieza = Math.Round(Value, nDECIMALES)

        End Set
    End Property 

    Public Property EAN13() As String
     
        Get
            EAN13 = _EAN13


        End Get
        Set(ByVal Value As String)


            _EAN13 = Value

        End Set
    End Property 

    Public Property UPC128() As String
     
        Get
            UPC128 = _UPC128


        End Get
        Set(ByVal Value As String)


            _UPC128 = Value

        End Set
    End Property 

    Public Property DUN14() As String
     
        Get
            DUN14 = _DUN14


        End Get
        Set(ByVal Value As String)


            _DUN14 = Value

        End Set
    End Property 

    Public Property SeEmpaca() As String
     
        Get
            SeEmpaca = _SeEmpaca


        End Get
        Set(ByVal Value As String)


            _SeEmpaca = Value

        End Set
    End Property 

    Public Property Etiqueta() As String
     
        Get
            Etiqueta = _Etiqueta


        End Get
        Set(ByVal Value As String)


            _Etiqueta = Value

        End Set
    End Property 

    Public Property Leyenda() As String
     
        Get
            Leyenda = _Leyenda


        End Get
        Set(ByVal Value As String)


            _Leyenda = Value

        End Set
    End Property 

    Public Property Observacion() As String
     
        Get
            Observacion = _Observacion


        End Get
        Set(ByVal Value As String)


            _Observacion = Value

        End Set
    End Property 

    Public Property Nota1() As String
     
        Get
            Nota1 = _Nota1


        End Get
        Set(ByVal Value As String)


            _Nota1 = Value

        End Set
    End Property 

    Public Property Nota2() As String
     
        Get
            Nota2 = _Nota2


        End Get
        Set(ByVal Value As String)


            _Nota2 = Value

        End Set
    End Property 

    Public Property IDTipoAfectacion() As String
     
        Get
            IDTipoAfectacion = _IDTipoAfectacion


        End Get
        Set(ByVal Value As String)


            _IDTipoAfectacion = Value

        End Set
    End Property 

    Public Property IDEstadoInterfaz() As Integer
     
        Get
            IDEstadoInterfaz = _IDEstadoInterfaz


        End Get
        Set(ByVal Value As Integer)


            _IDEstadoInterfaz = Value

        End Set
    End Property

    ''' <summary>
    ''' Zero means no state filter in Selecciona, because the test there compares against Nothing,
    ''' which for Integer is 0.
    ''' </summary>
    Public Property IDEstadoInterfazCondicion() As Integer

        Get
            IDEstadoInterfazCondicion = _IDEstadoInterfazCondicion


        End Get
        Set(ByVal Value As Integer)

            _IDEstadoInterfazCondicion = Value

        End Set
    End Property

    ''' <summary>
    ''' An unset DateTime is DateTime.MinValue, and that value is still formatted into the SQL by
    ''' the delete and update paths that read this property.
    ''' </summary>
    Public Property FechaHora() As DateTime

        Get
            FechaHora = _FechaHora


        End Get
        Set(ByVal Value As DateTime)


            _FechaHora = Value

        End Set
    End Property 

    ''' <summary>
    ''' Both range bounds are always written into the CondicionCiaProdEdoIntFecha update, so both
    ''' must be set before that call.
    ''' </summary>
    Public Property FechaHoraInicial() As DateTime

        Get
            FechaHoraInicial = _FechaHoraInicial


        End Get
        Set(ByVal Value As DateTime)


            _FechaHoraInicial = Value

        End Set
    End Property

     Public Property FechaHoraFinal() As DateTime

        Get
            FechaHoraFinal = _FechaHoraFinal


        End Get
        Set(ByVal Value As DateTime)


            _FechaHoraFinal = Value

        End Set
    End Property


    ''' <summary>
    ''' Selecciona returns this as a column; no statement in this class writes it or filters on it.
    ''' </summary>
    Public Property ProductoActivo() As String

        Get
            ProductoActivo = _ProductoActivo


        End Get
        Set(ByVal Value As String)


            _ProductoActivo = Value

        End Set
    End Property
    '---------------------------------------------------------------------------------------------------------
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String

        ' Starts as an unconditioned DELETE; a TipoEliminacion value outside the two cases below
        ' leaves it with no WHERE clause, so it targets every row.
        Dim strSQL As String = "DELETE FROM ProductoImportacion"

        Select Case TipoEliminacion
            Case TipoEliminacion.CondicionEstadoInterfaz
                ' Matches on IDEstadoInterfazCondicion, not IDEstadoInterfaz; for example, a
                ' condition of 3 yields DELETE FROM ProductoImportacion WHERE IDEstadoInterfaz =
                ' 3.
                strSQL += " WHERE IDEstadoInterfaz = " + IDEstadoInterfazCondicion.ToString

            Case TipoEliminacion.CondicionFecha
                ' The text returned by FormateaFecha is appended with no quotes around it, so it
                ' must already be a complete SQL literal for the statement to run.
                strSQL += " WHERE DateTime < " + FormateaFecha(FechaHora)

        End Select

        Return (strSQL)

    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        ' Uses the same named connection, strConnInterfaz, as every statement in this class.
        Dim MyDB = TipoDB("strConnInterfaz")

        Dim strCom As String = _CreaCadenaEliminacion(TipoEliminacion)

        ' The outcome is read back from MyDB.Err and MyDB.ErrorStr below rather than from a return
        ' value.
        MyDB.EjecutaDB(strCom)

        ' Overwrites any earlier error on this instance, so Err must be checked right after
        ' Elimina, before another call replaces it.
        Me._Err = MyDB.Err
        Me._ErrorStr = MyDB.ErrorStr

    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

        ' The SET list is appended per case; a value outside the three cases leaves the statement
        ' with nothing after SET.
        Dim strSQL As String = "UPDATE ProductoImportacion SET "

        Select Case TipoModificacion
            Case TipoModificacion.CancelaProductoAntiguo
                ' Moves every row in state 1 or 4 dated before FechaHora to IDEstadoInterfaz,
                ' across all companies and products, since no key filter is added; for example,
                ' IDEstadoInterfaz = 9 turns all such rows into state 9.
                strSQL += " IDEstadoInterfaz = " + IDEstadoInterfaz.ToString
                strSQL += " WHERE IDEstadoInterfaz IN (1,4)"
                strSQL += " AND DateTime < " + FormateaFecha(FechaHora)

            Case TipoModificacion.CondicionEstadoInterfaz
                ' Rewrites the state of all rows holding IDEstadoInterfazCondicion; with a
                ' condition of 1 and a new state of 2, the text is UPDATE ProductoImportacion SET
                ' IDEstadoInterfaz = 2 WHERE IDEstadoInterfaz = 1.
                strSQL += " IDEstadoInterfaz = " + IDEstadoInterfaz.ToString
                strSQL += " WHERE IDEstadoInterfaz = " + IDEstadoInterfazCondicion.ToString

            Case TipoModificacion.CondicionCiaProdEdoIntFecha
                ' Two columns are set in this case, so the trailing comma separates the new state
                ' from the new DateTime taken from FechaHora.
                strSQL += " IDEstadoInterfaz = " + IDEstadoInterfaz.ToString + ","
                strSQL += " DateTime = " + FormateaFechaHora(FechaHora)

                strSQL += " WHERE IDCompania = " + IDCompania.ToString
                ' Doubling apostrophes keeps the literal closed; a product O'R becomes 'O''R'.
                strSQL += " AND IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
                strSQL += " AND IDEstadoInterfaz = " + IDEstadoInterfazCondicion.ToString

                ' Both bounds are inclusive, and the parentheses keep the range together as one
                ' condition within the AND chain.
                strSQL += " AND (DateTime >= " + FormateaFechaHora(FechaHoraInicial)
                strSQL += " AND DateTime <= " + FormateaFechaHora(FechaHoraFinal) + ")"

        End Select

        Return (strSQL)

    End Function

    ''' <summary>
    ''' Follows the same flow as _Elimina: build the text, run it on strConnInterfaz, then copy the
    ''' error state.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As TipoModificacion)

        Dim MyDB = TipoDB("strConnInterfaz")

        Dim strCom As String = _CreaCadenaModificacion(TipoModificacion)

        MyDB.EjecutaDB(strCom)

        Me._Err = MyDB.Err
        Me._ErrorStr = MyDB.ErrorStr

    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Function _Selecciona() As DataSet

        ' Takes the first value of the strProyecto app setting; if the key is absent, GetValues
        ' returns Nothing and this line throws, so the setting must exist.
        Dim gsPROYECTO As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Dim MyDB = TipoDB("strConnInterfaz")

        Dim strSQL As String = "SELECT IDCompania, IDProducto, IDTipoProducto, IDDivisionProducto, IDGrupoProducto, "
        strSQL += " IDFamiliaProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad,"
        strSQL += " IDRotacionABC, IDUnidadCubicacion, Nombre, Peso, Largo, Ancho, Alto, Volumen,"
        strSQL += " CostoUnitario, CostoAlmacen, PesoPieza, LargoPieza, AnchoPieza, AltoPieza, VolumenPieza,"

        ' Only the exact, case-sensitive value SERVICIAL drops SeEmpaca from the column list;
        ' VELLERA and every other value select the same columns.
        Select Case gsPROYECTO
            Case "VELLERA"
                strSQL += " EAN13, UPC128, DUN14, SeEmpaca, Etiqueta, Leyenda, Observacion, Nota1, Nota2, "

            Case "SERVICIAL"
                strSQL += " EAN13, UPC128, DUN14, Etiqueta, Leyenda, Observacion, Nota1, Nota2, "

            Case Else
                strSQL += " EAN13, UPC128, DUN14, SeEmpaca, Etiqueta, Leyenda, Observacion, Nota1, Nota2, "

        End Select

        ' The timestamp column is named DateTime, the same column the update and delete statements
        ' compare against.
        strSQL += " IDTipoAfectacion, IDEstadoInterfaz, DateTime, ProductoActivo"

        strSQL += " FROM ProductoImportacion"

        ' This always-true seed lets each optional filter below begin with AND.
        strSQL += " WHERE 1=1"

        ' Nothing is 0 for a Long, so a zero company adds no filter and returns rows for all
        ' companies.
        If IDCompania <> Nothing Then
            strSQL += " AND IDCompania = " + IDCompania.ToString
        End If

        ' Likewise, a zero condition returns rows in every state.
        If IDEstadoInterfazCondicion <> Nothing Then
            strSQL += " AND IDEstadoInterfaz = " + IDEstadoInterfazCondicion.ToString
        End If

        ' Custom ordering needs both CampoOrdena and TipoOrdena set and accepted by _OrdenValido;
        ' And evaluates both comparisons, while AndAlso skips validation when either is unset.
        If (CampoOrdena <> Nothing And TipoOrdena <> Nothing) AndAlso _OrdenValido(CStr(CampoOrdena), CStr(TipoOrdena)) Then
            ' The raw values are appended, not the trimmed ones that _OrdenValido checked; with
            ' CampoOrdena "Peso, Nombre" and TipoOrdena "desc" the clause is ORDER BY Peso, Nombre
            ' desc, and SQL applies that direction only to Nombre.
            strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena
        Else
            ' Fallback order when no valid sort is given.
            strSQL += " ORDER BY IDCompania, IDProducto, DateTime"
        End If

        ' The returned DataSet's table is named ProductoImportacion, and the error state is copied
        ' before returning so the caller checks Err alongside the result.
        Dim MyReg As DataSet = MyDB.SeleccionaDB(strSQL, "ProductoImportacion")

        Me._Err = MyDB.Err
        Me._ErrorStr = MyDB.ErrorStr

        Return (MyReg)

    End Function
    '---------------------------------------------------------------------------------------------------------

    Private Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean

        ' Whitelist of sortable names, matched case-insensitively against each requested field.
        Dim aColumnas() As String = {"IDCompania", "IDProducto", "IDTipoProducto", "IDDivisionProducto", "IDGrupoProducto", _
            "IDFamiliaProducto", "IDLineaVenta", "IDUnidadProducto", "IDDefinicionAlmacenaje", "IDCaducidad", _
            "IDRotacionABC", "IDUnidadCubicacion", "Nombre", "Peso", "Largo", "Ancho", "Alto", "Volumen", _
            "CostoUnitario", "CostoAlmacen", "PesoPieza", "LargoPieza", "AnchoPieza", "AltoPieza", "VolumenPieza", _
            "EAN13", "UPC128", "DUN14", "SeEmpaca", "Etiqueta", "Leyenda", "Observacion", "Nota1", "Nota2", _
            "IDTipoAfectacion", "IDEstadoInterfaz", "DateTime", "ProductoActivo"}

        ' The direction is trimmed and upper-cased before the check, so " desc " passes, but
        ' anything else, including an empty string, fails.
        Dim strTipo As String = Tipo.Trim.ToUpperInvariant
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            Return False
        End If

        ' Each comma-separated part must match a listed column after trimming; "peso , Nombre"
        ' passes, "Peso DESC, Nombre" fails because per-column directions are not in the list, and
        ' a trailing comma fails on its empty part.
        For Each strParte As String In Campo.Split(","c)
            Dim strCampo As String = strParte.Trim
            Dim bEncontrado As Boolean = False
            For Each strColumna As String In aColumnas
                If String.Equals(strColumna, strCampo, StringComparison.OrdinalIgnoreCase) Then
                    bEncontrado = True
                    Exit For
                End If
            Next
            If Not bEncontrado Then
                Return False
            End If
        Next

        ' Reached only when the direction is valid and every part matched.
        Return True

    End Function

    ''' <summary>
    ''' Set IDEstadoInterfazCondicion or FechaHora, whichever the chosen TipoEliminacion reads,
    ''' before calling.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Call _Elimina(TipoEliminacion)
    End Sub
    ''' <summary>
    ''' Set IDEstadoInterfaz, plus the properties the chosen case filters on, before calling.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        Call _Modifica(TipoModificacion)
    End Sub
    ''' <summary>
    ''' Filters on IDCompania and IDEstadoInterfazCondicion only when they are non-zero, and sorts
    ''' by CampoOrdena and TipoOrdena or by the default order.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function
    
End Class
