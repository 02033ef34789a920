Option Explicit On

Imports System.Web.UI.HtmlControls
Imports System.Web.UI.MobileControls

''' <summary>
''' Helpers for the radio terminal pages. Per-user state lives in VariablesRF_Class under the user
''' id and a name ("IDBodega", "IDRol", "URL", "IDEquipo"...). Later helpers read values that
''' earlier ones stored.
''' </summary>
Module GeneralRF_Module

    ' Permission ids (IDSistema, IDModulo, IDSubModulo, IDProceso) that ra_UbicaEnAnden passes to
    ' ValidaPermisosRF under names; the numbers are those of the RF picking page ra_Surtido (1, 8, 21, 5).
    Public Enum TareasaUnaBodegas
        BODEGAS = 1
    End Enum

    Public Enum MenusaDosBodegas
        ACCIONES_DEL_PRODUCTO = 8
    End Enum

    Public Enum MenusaTresBodegas
        SURTIDO = 21
    End Enum

    Public Enum MenusaCuatroBodegas
        UBICAR_PRODUCTO_EN_ANDEN = 5
    End Enum

#Region "Funciones Generales"

    Public Function usuarioBodegaRF(ByVal IDUsuario As String, _
                                    ByRef IDRol As Long, _
                                    ByRef msgError As String) As Boolean

        'Descripción: Valida el usuario, obtiene la bodega si es que solo tiene una y el rol.
        '             Almacena estos valores en el archivo de sesion del usuario
        'Parámetros: IDUsuario - Usuario del sistema
        'Devuelve: True si no hubo error
        '          IDRol - Rol del usuario seleccionado
        '          msgError - Mensaje de error

        Dim bRes As Boolean = True 'Regresa el resultado de la funcion
        Dim vRes As DataSet 'Resultado de las consultas

        Dim BC As New UsuarioBodegaCompania_Class
        Dim VAR As New VariablesRF_Class

        ' Cleared first, so on success the caller gets Nothing rather than an older message.
        msgError = Nothing

        BC.IDUsuario = IDUsuario
        vRes = BC.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not BC.Err Then

            'Valida el número de bodegas
            If vRes.Tables(0).Rows.Count = 1 Then

                'Guarda variables iniciales en el archivo de sesion del usuario
                VAR.Escribe(IDUsuario, "IDBodega", vRes.Tables(0).Rows(0).Item("IDBodega"))

                ' IDRol is in/out: 0 means "take it from the session store", while any other value
                ' overwrites the stored role.
                If IDRol = 0 Then
                    'Lee en el archiveo de sesion del usuario el valor del rol
                    VAR.SeleccionaProceso(IDUsuario, "IDRol")
                    If Not VAR.Err Then
                        IDRol = CLng(VAR.Valor)
                    Else
                        bRes = False
                    End If
                Else
                    'Si el IDRol <> 0, significa que ya estaba preestablecido, lo almacena
                    VAR.Escribe(IDUsuario, "IDRol", IDRol.ToString)
                End If

                ' Only the session read of the role can make bRes false at this point.
                If Not bRes Then
                    msgError = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                'No se puede seleccionar mas de una bodega, cuando esta configurado directamente en el usuario
                bRes = False
                ' Any count other than exactly one ends here, zero included.
                msgError = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            bRes = False
            msgError = BC.ErrorStr
        End If

        BC = Nothing
        VAR = Nothing

        ' The DataSet is disposed only when the query returned one.
        If Not vRes Is Nothing Then
            vRes.Dispose()
            vRes = Nothing
        End If

        Return bRes

    End Function

    ''' <summary>
    ''' The result depends only on SEG.Valida. The URL check only adds detail to msgError, and
    ''' msgError is left unchanged when permission is granted.
    ''' </summary>
    Public Function ValidaPermisosRF(ByVal _IDUsuario As String, _
                                     ByVal _IDRol As Integer, _
                                     ByVal _IDSistema As Integer, _
                                     ByVal _IDModulo As Integer, _
                                     ByVal _IDSubmodulo As Integer, _
                                     ByVal _IDProceso As Integer, _
                                     ByVal _URLActual As String, _
                                     ByRef msgError As String) As Boolean

        'Descripción: Valida los permisos del usuario para realizar el proceso. Detecta un
        '             posible puenteo de proceso si han cambiado los permisos sin haber terminado
        '             el proceso
        'Parámetros: _IDUsuario - Usuario del sistema
        '            _IDRol - Rol
        '            _IDSistema - Sistema
        '            _IDModulo - Modulo
        '            _IDSubmodulo - Submodulo
        '            _IDProceso - Proceso
        '            _URLActual - Página actual
        '            msgError - Mensaje de error
        'Devuelve: True si tiene permisos
        '          msgError - Mensaje de error si hubo inconveniente

        Dim SEG As New Seguridad_Class
        Dim VAR As New VariablesRF_Class
        Dim URLVar As String
        Dim ValPermiso As Boolean = False

        'Validación de permisos básicos del usuario
        If Not SEG.Valida(_IDUsuario, _
                          _IDRol, _
                          _IDSistema, _
                          _IDModulo, _
                          _IDSubmodulo, _
                          _IDProceso) Then

            msgError = "No se tiene permiso para accesar a este modulo. "

            'Detección de un posible puenteo del proceso

            'Obtiene la ultima url del proceso que se estaba ejecutando del usuario
            URLVar = VAR.ObtieneValor(_IDUsuario, "URL")

            'Comparacion
            If URLVar <> Nothing Then
                ' The last recorded URL equals this page, so the user was in the middle of this
                ' process when the role lost permission.
                If URLVar = _URLActual Then
                    msgError = msgError & " Verifique los permisos con el administrador del sistema para el rol "
                    msgError = msgError & _IDRol.ToString & " y el usuario " & _IDUsuario
                    msgError = msgError & " porque se quedo el proceso del modulo sin terminar. Deben asignarse permisos nuevamente"
                    msgError = msgError & " al modulo para que se termine el proceso y se restablezca la operacion de la "
                    msgError = msgError & " terminal"
                End If
            End If
        Else
            ValPermiso = True
        End If

        VAR = Nothing
        Return ValPermiso
    End Function

    ''' <summary>
    ''' True only when the stored "URL" equals URLActual and the stored "FormaActual" equals
    ''' pantalla.
    ''' </summary>
    Public Function ValidaFormaRF(ByVal IDUsuario As String, _
                                  ByVal pantalla As String, _
                                  ByVal URLActual As String, _
                                  ByRef msgError As String) As Boolean

        'Descripción: Compara si se esta en secuencia o no.
        'Parámetros: IDUsuario - Usuario del sistema
        '            pantalla - Pantalla de proceso solicitada
        '            URLActual - Página actual
        '            msgError - Mensaje de error
        'Devuelve: True si no hubo error en la comparación
        '          msgError - Mensaje de error

        Dim VAR As New VariablesRF_Class
        Dim pantallaVAR As String
        Dim resVal As Boolean

        'Busca si la pantalla anterior es igual a la actual, si lo es, la página se refrescó
        If VAR.ObtieneValor(IDUsuario, "URL") = URLActual Then
            'Traer el nombre de la página
            VAR.SeleccionaProceso(IDUsuario, "FormaActual")
            pantallaVAR = VAR.Valor
            'Compara la pantalla que se actualizo con la que se tenia anteriormente
            If pantalla <> pantallaVAR Then
                msgError = "Pantalla fuera de secuencia, favor de no activar los controles del " & _
                           "navegador. Será redireccionado a la pantalla correspondiente de la " & _
                           "secuencia del proceso actual."
                resVal = False
            Else
                resVal = True
            End If
        Else
            'Error al no tener la secuencia, debe de reiniciar el proceso
            msgError = "Pantalla fuera de secuencia, favor de no activar los controles del " & _
                       "navegador. Será redireccionado a la pantalla correspondiente de la " & _
                       "secuencia del proceso actual."
            ' Reached when the stored URL differs or is absent. It gives the same message as a
            ' screen mismatch.
            resVal = False
        End If

        VAR = Nothing
        Return resVal
    End Function

    Public Function DarFormatoSQLCadenaConComas(ByVal CadenaConComas As String) As String

        ' Descripción: Saca el formato a cadena concatenada por comas para meterse a una consulta de BD.
        '          Ejm: '123',ABC','Ahx'  =>  123','ABC','Ahx

        Dim FormatoCadena As String

        CadenaConComas = CadenaConComas.Trim
        ' The last character is always dropped, so a trailing comma is expected. For example,
        ' "a,b,c," becomes "a','b','c" and the caller supplies the outer quotes. If the input is
        ' empty or only blanks, Substring throws.
        FormatoCadena = CadenaConComas.Substring(0, CadenaConComas.Length - 1).Replace(",", "','")

        Return FormatoCadena
    End Function

#End Region

#Region "Utilerias"
    ''' <summary>
    ''' Reserves the equipment for the user. It stores the container count and the equipment id and
    ''' resets "NumeroConjuntosSurtidos" to 0, so each reservation starts a new picking count.
    ''' </summary>
    Public Function ValidaEquipoApartaRF(ByVal IDUsuario As String, _
                                         ByVal IDEquipo As String, _
                                         ByRef msgError As String) As Boolean
        Dim res As Boolean = False
        Dim EQ As New Equipo_Class
        Dim VAR As New VariablesRF_Class

        ' Blank or all-space input counts as missing.
        If Trim(IDEquipo) <> Nothing Then
            'Aparta el equipo
            EQ.Aparta(Trim(IDEquipo), IDUsuario)
            If Not EQ.Err Then
                VAR.Escribe(IDUsuario, "NumeroContenedores", EQ.NumeroContenedores.ToString)
                VAR.Escribe(IDUsuario, "NumeroConjuntosSurtidos", "0")
                VAR.Escribe(IDUsuario, "IDEquipo", EQ.IDEquipo.ToString)
                res = True
            Else
                msgError = EQ.ErrorStr
            End If
        Else
            msgError = "Falta el equipo"
        End If

        VAR = Nothing
        EQ = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Stores the warehouse's "SurtirPorEstacion" flag for later screens. If the read fails, "NO"
    ''' is stored so the variable always exists afterwards. This needs "IDBodega" to be stored
    ''' already, because CLng needs a number.
    ''' </summary>
    Public Function SurtidoPorEstacionRF(ByVal IDUsuario As String) As Boolean
        Dim res As Boolean = False
        Dim CB As New ConfiguracionBodega_Class
        Dim VAR As New VariablesRF_Class

        CB.IDBodega = CLng(VAR.ObtieneValor(IDUsuario, "IDBodega"))
        CB.SeleccionaProceso()

        If Not CB.Err Then
            VAR.Escribe(IDUsuario, "SurtirPorEstacion", CB.SurtirPorEstacion)
            ' Only the exact text "SI" returns True.
            If CB.SurtirPorEstacion = "SI" Then
                res = True
            End If
        Else
            VAR.Escribe(IDUsuario, "SurtirPorEstacion", "NO")
        End If

        CB = Nothing
        VAR = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Needs "IDEquipo" stored by ValidaEquipoApartaRF, because CInt needs a number. The stored
    ''' variable is not removed here.
    ''' </summary>
    Public Sub LiberaEquipoRF(ByVal IDUsuario As String)
        Dim VAR As New VariablesRF_Class
        Dim EQ As New Equipo_Class

        EQ.IDEquipo = CInt(VAR.ObtieneValor(IDUsuario, "IDEquipo"))
        EQ.Libera(EQ.IDEquipo, IDUsuario)

        VAR = Nothing
    End Sub


    ''' <summary>
    ''' The station is optional. Blank input returns True and removes any stored "IDEstacion".
    ''' </summary>
    Public Function ValidaEstacionRF(ByVal IDUsuario As String, _
                                     ByVal sIDEstacion As String, _
                                     ByRef msgError As String) As Boolean
        Dim VAR As New VariablesRF_Class
        Dim EST As New Estacion_Class
        Dim res As Boolean

        res = False

        If Trim(sIDEstacion) <> Nothing Then
            ' IsNumeric also accepts decimals, and CInt rounds them to the nearest even number, so
            ' "2.5" becomes station 2.
            If IsNumeric(Trim(sIDEstacion)) Then
                EST.IDBodega = CLng(VAR.ObtieneValor(IDUsuario, "IDBodega"))
                EST.IDEstacion = CInt(Trim(sIDEstacion))
                EST.SeleccionaProceso()

                If Not EST.Err Then
                    res = True
                    VAR.Escribe(IDUsuario, "IDEstacion", EST.IDEstacion.ToString)
                Else
                    msgError = EST.ErrorStr
                End If
            Else
                msgError = "La estación debe ser un valor numérico"
            End If
        Else
            res = True
            VAR.Elimina(IDUsuario, "IDEstacion")
        End If

        EST = Nothing
        VAR = Nothing
        Return res

    End Function

    ''' <summary>
    ''' The typed location must equal the "IDUbicacion" suggested on the previous screen before it
    ''' is reserved.
    ''' </summary>
    Public Function ValidaUbicacionApartaRF(ByVal IDUsuario As String, _
                                            ByRef sIDUbicacion As String, _
                                            ByRef msgError As String) As Boolean
        Dim VAR As New VariablesRF_Class
        Dim UB As New Ubicacion_Class
        Dim res As Boolean
        Dim lIDUbicacion As Long

        res = False
        If Trim(sIDUbicacion) <> Nothing Then
            If IsNumeric(Trim(sIDUbicacion)) Then
                'Agrego el proceso de comparacion de la ubicacion
                'Obten la ubicacio sugerida de las variables que guarde en la pantalla anterior
                lIDUbicacion = CLng(VAR.ObtieneValor(IDUsuario, "IDUbicacion"))
                'Compara la ubicacion digitada con la ubicacion sugerida, si son iguales se continua con los calculos
                If CLng(Trim(sIDUbicacion)) = lIDUbicacion Then

                    'Coloca la ubicacion apartada
                    UB.IDBodega = CLng(VAR.ObtieneValor(IDUsuario, "IDBodega"))
                    UB.IDUbicacion = lIDUbicacion

                    If UB.Aparta Then
                        res = True
                    Else
                        'Revisa si es un error de la ubicacion. Solo ocurre por picking
                        If UB.IDBloqueo <> 0 And UB.IDBloqueo > 2 Then
                            sIDUbicacion = "-1"
                        End If
                        'Pon el mensaje de error
                        msgError = UB.ErrorStr
                    End If
                Else
                    msgError = "La ubicación confirmada no corresponde a la ubicación indicada"
                End If
            Else
                msgError = "La ubicación tiene que ser un valor numérico"
            End If
        Else
            msgError = "No ha indicado la ubicación"
        End If

        VAR = Nothing
        UB = Nothing

        Return res
    End Function

#Region "Producto"

    ''' <summary>
    ''' The scanned code matches when ValidaProducto resolves it to a display id equal to the stored
    ''' "IDProducto". A barcode and a product code therefore both pass if they resolve to the same
    ''' product. This needs "IDCompania" stored.
    ''' </summary>
    Public Function ValidaProductoRF(ByVal IDUsuario As String, _
                                     ByRef sIDProducto As String, _
                                     ByRef msgError As String) As Boolean

        'Descripción: Valida si el producto debe contener codigo de barras. Retorna el valor del
        '             código de barras
        'Parámetros: IDUsuario - Usuario del sistema
        '            sIDProducto - Código de barras del producto a validar
        '            msgError - Mensaje de error
        'Devuelve: True si el producto coincidió

        Dim VAR As New VariablesRF_Class
        Dim P As New Producto_Class
        Dim VariableIDProducto As String 'Producto que se indico desde el terminal de radio
        Dim VariableIDCompania As Long 'Compañía del artículo
        Dim VariableIDProductoDespliegue As String 'Producto como se despliega
        Dim valCodBarras As Boolean 'Indica si se validaron los codigos de barras
        Dim resVal As Boolean 'Resultado de la validación

        resVal = False
        If Trim(sIDProducto) <> Nothing Then
            'Obten el campo del valor que controla la compañía que hay que seleccionar
            VariableIDCompania = CLng(VAR.ObtieneValor(IDUsuario, "IDCompania"))
            'Obten el campo del valor que controla el producto que se debe buscar
            VariableIDProducto = VAR.ObtieneValor(IDUsuario, "IDProducto")
            If P.ValidaProducto(VariableIDCompania, _
                                Trim(sIDProducto), _
                                VariableIDProductoDespliegue, _
                                valCodBarras) Then
                'Compara el producto seleccionado con la variable
                If VariableIDProducto = VariableIDProductoDespliegue Then
                    resVal = True
                Else
                    msgError = "El producto confirmado no es el indicado"
                End If
            Else
                msgError = "El producto indicado no existe en el sistema." & P.ErrorStr
            End If
        Else
            msgError = "No se ha indicado el producto"
        End If


        VAR = Nothing
        Return resVal
    End Function

#End Region

#Region "Surtido"
    ''' <summary>
    ''' Exactly one row supplies the presentation. Zero or several rows fall back to 1 unit per box
    ''' and 1 box per set, so a set then counts as a single unit.
    ''' </summary>
    Public Sub ObtienePresentacionActualRF(ByRef _UnidadesXCaja As Double, _
                                           ByRef _CajasXConjunto As Integer, _
                                           ByRef _Conjunto As Conjunto_Class)

        Dim dTbl As DataTable
        Dim dr As DataRow
        Dim resultReg As Integer

        'Obtiene la información de presentacion
        resultReg = _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ArmadosEnPasilloSurt, _
                                                dTbl, _
                                                dr)
        If resultReg = 1 Then
            _UnidadesXCaja = CDbl(dr.Item("UnidadXCaja"))
            _CajasXConjunto = CInt(dr.Item("CajaXConjunto"))
        Else
            './No existen conjuntos en el pasillo de surtido
            _UnidadesXCaja = 1
            _CajasXConjunto = 1
        End If
    End Sub

    ''' <summary>
    ''' _CantidadConjunto is written only on success. On error the caller's value stays as it was.
    ''' </summary>
    Public Function ObtieneCantidadConjuntoRF(ByVal IDConjunto As String, _
                                              ByRef _CantidadConjunto As Double, _
                                              ByRef msError As String) As Boolean
        Dim ConRF As New Conjunto_Class
        Dim resExito As Boolean

        resExito = False

        'Verifica que el conjunto tenga una cantidad > 0
        ConRF.IDConjunto = IDConjunto
        ConRF.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If ConRF.Err Then
            msError = ConRF.ErrorStr
        Else
            _CantidadConjunto = ConRF.Cantidad
            resExito = True
        End If

        ConRF = Nothing

        Return resExito
    End Function
#End Region

#End Region

#Region "Métodos auxiliares"
    ''' <summary>
    ''' Each call adds another stylesheet link to the form header, so call it once per form.
    ''' </summary>
    Public Sub AsignaEstiloRF(ByRef _Frm As System.Web.UI.MobileControls.Form)
        Dim ctl As HtmlLink

        ctl = New HtmlLink
        ctl.Attributes("type") = "text/css"
        ctl.Attributes("href") = "/LORSANIX/Radio/Styles/radio.css"
        ctl.Attributes("rel") = "stylesheet"

        _Frm.Header.Controls.Add(ctl)

        ctl = Nothing
    End Sub
#End Region

End Module
