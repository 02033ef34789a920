' Checks that the caller's web session is still the only open one for its user, then checks that
' the user holds the given role and that the role may reach a submodule or one process, and
' separately expires application cookies. Each _Valida overload starts with ValidaSesion on the
' session id kept in session state, and the wider overloads also call the two-argument _Valida
' before querying permissions. The Boolean result says whether access is granted, while _Err and
' _ErrorStr hold the reason for a refusal. Valida and LstProcesos only forward to their
' underscore-prefixed counterparts. ValidaSesion reads the Multicuenta setting to choose between
' two database access paths.
Imports System.Web
Imports System.Web.UI

Public Class Seguridad_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Expires every request cookie except the auto-detect, session-id and .ASPXWUCSECUR ones by
    ''' sending a same-named cookie dated one day in the past, which makes the browser drop it.
    ''' </summary>
    Public Function EliminaCookie(ByRef _Page As Page)
        Dim applicationCookie As HttpCookie
        For i = 0 To _Page.Request.Cookies.Count - 1
            Dim cookieName As String = _Page.Request.Cookies(i).Name
            If cookieName <> "AspxAutoDetectCookieSupport" And cookieName <> "ASP.NET_SessionId" _
                And cookieName <> ".ASPXWUCSECUR" Then
                applicationCookie = New System.Web.HttpCookie(cookieName)
                applicationCookie.Expires = DateTime.Now.AddDays(-1)
                _Page.Response.Cookies.Add(applicationCookie)
            End If
        Next
    End Function

    ''' <summary>
    ''' Grants access when the session is valid, the user holds the role, and the role has at least
    ''' one active process in the given system/module/submodule.
    ''' </summary>
    Public Function _Valida(_IDUsuario As String, _IDRol As Integer, _
                            _IDSistema As Integer, _
                            _IDModulo As Integer, _
                            _IDSubmodulo As Integer) As Boolean

        Dim Permiso As Permiso_Class = New Permiso_Class()
        Dim ProcesoSubmodulo As New ProcesoSubModulo_Class
        Dim dts As DataSet
        Dim dtT As DataTable
        Dim _Ok As Boolean = False

        'Validar sesión *******************************
        Dim Sesion As String = HttpContext.Current.Session("IDSesion")
        Dim Usuario As String = ValidaSesion(Sesion)
        HttpContext.Current.Session("IDSesion") = Sesion
        ' An empty name covers a missing, closed or superseded session and any database exception,
        ' and every one of them sends the user to the login page; Response.Redirect with only a
        ' URL ends the response, so the later steps normally do not run.
        If Usuario = vbNullString Then
            _Err = True
            _Valida = False
            _ErrorStr = "No se permite más de una sesión por usuario."
            HttpContext.Current.Response.Redirect("~/Personal/prs_LogIn.aspx")
        ElseIf _Valida(_IDUsuario, _IDRol) Then
            Permiso.IDSistema = _IDSistema
            Permiso.IDModulo = _IDModulo
            Permiso.IDSubModulo = _IDSubmodulo
            Permiso.IDRol = _IDRol
            dts = Permiso.Selecciona(Permiso_Class.TipoConsulta.ProcesosActivosSubmodulo)
            ' A failed permission query is reported as the role lacking permission, not as a
            ' database error.
            If Not Permiso.Err Then
                dtT = dts.Tables(0)
                ' Any row is enough: the query returns the role's active processes in the
                ' submodule, and an empty table means none are permitted or all are inactive.
                If dtT.Rows.Count > 0 Then
                    _Err = False
                    _ErrorStr = Nothing
                    _Ok = True
                Else
                    _Err = True
                    _ErrorStr = "No se tienen permisos para los procesos del submodulo o estan inactivos"
                End If
            Else
                _Err = True
                _ErrorStr = "El Rol " & _IDRol.ToString & " no tiene permiso para este proceso"
            End If
        End If
        Permiso = Nothing
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If Not dtT Is Nothing Then
            dtT.Dispose()
            dtT = Nothing
        End If
        ' True only on the path that found rows; every refusal leaves _Ok at its initial False.
        _Valida = _Ok
    End Function
    ''' <summary>
    ''' Checks the session, then treats any error from UsuarioRol.SeleccionaProceso as the user not
    ''' being assigned to the role, and clears the error state on success so an earlier failure does
    ''' not carry over.
    ''' </summary>
    Public Function _Valida(_IDUsuario As String, _IDRol As Integer) As Boolean
        Dim UsuarioRol As UsuarioRol_Class = New UsuarioRol_Class()

        'Validar sesión *******************************
        Dim Sesion As String = HttpContext.Current.Session("IDSesion")
        Dim Usuario As String = ValidaSesion(Sesion)
        HttpContext.Current.Session("IDSesion") = Sesion
        If Usuario = vbNullString Then
            _Err = True
            _ErrorStr = "No se permite más de una sesión por usuario."
            HttpContext.Current.Response.Redirect("~/Personal/prs_LogIn.aspx")
        Else
            '************************************************

            UsuarioRol.IDUsuario = _IDUsuario
            UsuarioRol.IDRol = _IDRol
            UsuarioRol.SeleccionaProceso()
            If UsuarioRol.Err Then
                _Err = True
                _ErrorStr = "El usuario " & _IDUsuario & " no esta asignado al rol " & _IDRol.ToString
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        End If
        UsuarioRol = Nothing
        Return Not Err
    End Function

    ''' <summary>
    ''' Like the five-argument check, but it asks for permission on one process and then requires
    ''' that process's security state to be exactly 1.
    ''' </summary>
    Public Function _Valida(_IDUsuario As String, _IDRol As Integer, _
                            _IDSistema As Integer, _
                            _IDModulo As Integer, _
                            _IDSubmodulo As Integer, _
                            _IDProceso As Integer) As Boolean
        Dim Permiso As Permiso_Class = New Permiso_Class()
        Dim Proceso As ProcesoSubModulo_Class = New ProcesoSubmodulo_Class()
        Dim _Ok As Boolean = False

        'Validar sesión *******************************
        Dim Sesion As String = HttpContext.Current.Session("IDSesion")
        Dim Usuario As String = ValidaSesion(Sesion)
        HttpContext.Current.Session("IDSesion") = Sesion
        If Usuario = vbNullString Then
            _Err = True
            _Valida = False
            _ErrorStr = "No se permite más de una sesión por usuario."
            HttpContext.Current.Response.Redirect("~/Personal/prs_LogIn.aspx")
        ElseIf _Valida(_IDUsuario, _IDRol) Then
            Permiso.IDSistema = _IDSistema
            Permiso.IDModulo = _IDModulo
            Permiso.IDSubModulo = _IDSubmodulo
            Permiso.IDProceso = _IDProceso
            Permiso.IDRol = _IDRol
            Permiso.SeleccionaProceso()
            If Not Permiso.Err Then
                Proceso.IDSistema = _IDSistema
                Proceso.IDModulo = _IDModulo
                Proceso.IDSubModulo = _IDSubmodulo
                Proceso.IDProceso = _IDProceso
                Proceso.SeleccionaProceso()
                If Not Proceso.Err Then
                    ' Only state 1 is accepted; _LstProcesos filters on the same value, so
                    ' processes it lists pass this test.
                    If Proceso.IDEstadoSeguridad <> 1 Then
                        _Err = True
                        _ErrorStr = "El proceso esta actualmente fuera de servicio, esta bloqueado o inactivo"
                    Else
                        _Ok = True
                    End If
                Else
                    _Err = True
                    ' The process lookup's own message is passed on unchanged.
                    _ErrorStr = Proceso.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "El Rol " & _IDRol.ToString & " no tiene permiso para este proceso"
            End If
        End If
        Permiso = Nothing
        Proceso = Nothing
        Return _Ok
    End Function

    ''' <summary>
    ''' Returns the first table of processes in the submodule whose security state is 1, or Nothing
    ''' with _Err set when the lookup fails.
    ''' </summary>
    Public Function _LstProcesos(ByVal _IDSistema As Integer, _
                                 ByVal _IDModulo As Integer, _
                                 ByVal _IDSubmodulo As Integer) As DataTable
        Dim PSM As ProcesoSubModulo_Class = New ProcesoSubmodulo_Class
        PSM.IDSistema = _IDSistema
        PSM.IDModulo = _IDModulo
        PSM.IDSubModulo = _IDSubmodulo
        PSM.IDEstadoSeguridad = 1
        Dim dst As DataSet = PSM.SeleccionaBuscaGeneral
        Dim dtT As DataTable
        If Not PSM.Err Then
            dtT = dst.Tables(0)
        Else
            _Err = True
            _ErrorStr = PSM.ErrorStr
        End If
        ' Only the DataSet reference is released here, and the table taken from it is still the
        ' one returned.
        If Not dst Is Nothing Then
            dst.Dispose()
            dst = Nothing
        End If

        _LstProcesos = dtT
    End Function
    ''' <summary>
    ''' The public Valida and LstProcesos overloads add nothing and simply call the matching
    ''' underscore-prefixed methods.
    ''' </summary>
    Public Function Valida(_IDUsuario As String, _IDRol As Integer) As Boolean
        Valida = _Valida(_IDUsuario, _IDRol)
    End Function
    Public Function Valida(_IDUsuario As String, _IDRol As Integer,
                           _IDSistema As Integer,
                           _IDModulo As Integer,
                           _IDSubmodulo As Integer,
                           _IDProceso As Integer) As Boolean
        Valida = _Valida(_IDUsuario, _IDRol, _IDSistema, _IDModulo, _IDSubmodulo, _IDProceso)
    End Function
    Public Function Valida(_IDUsuario As String, _IDRol As Integer,
                           _IDSistema As Integer,
                           _IDModulo As Integer,
                           _IDSubmodulo As Integer) As Boolean
        Valida = _Valida(_IDUsuario, _IDRol, _IDSistema, _IDModulo, _IDSubmodulo)
    End Function

    Public Function LstProcesos(ByVal _IDSistema As Integer, _
                                 ByVal _IDModulo As Integer, _
                                 ByVal _IDSubmodulo As Integer) As DataTable
        LstProcesos = _LstProcesos(_IDSistema, _IDModulo, _IDSubmodulo)
    End Function

    ''' <summary>
    ''' Returns the user's first name and paternal surname while the session is open, otherwise
    ''' Nothing. When the user has several open sessions, all but the newest are closed first. For
    ''' example, with open sessions 10 and 12 where 12 started later, a request carrying 10 counts
    ''' 2, closes 10, then finds its end time set and returns Nothing. A request carrying 12 returns
    ''' the name.
    ''' </summary>
    Public Function ValidaSesion(ByRef Sesion As String) As String
        Dim Sentencia As String
        Dim FechaHoraFinal As String
        Dim IDUsuario As String
        Dim Multicuenta As String = Nothing

        Dim DB As DBNew_Class = New DBNew_Class
        Try
            Sentencia = "Select Multicuenta From ConfiguracionSistema"
            Multicuenta = DB.ObtienePrimerDato(Sentencia)

            ' Val turns the stored id into a number before it is quoted, so text that does not
            ' start with digits becomes 0 and "15abc" becomes 15.
            Sentencia = "Select IDUsuario From Sesion Where IDSesion ='" & CStr(Val(Sesion)) & "'"
            ' Only the exact value "SI" routes queries through the external variants; any other
            ' value, including Nothing, uses the default connection.
            If Multicuenta = "SI" Then
                IDUsuario = DB.ObtienePrimerDatoExterna(Sentencia)
            Else
                IDUsuario = DB.ObtienePrimerDato(Sentencia)
            End If
            If IDUsuario <> vbNullString Then

                ' Apostrophes in the user id are doubled so the literal stays a single SQL string.
                Sentencia = "Select Count(IDSesion) From Sesion Where IDUsuario ='" & IDUsuario.Replace("'", "''") & "'" & _
                            " And FechaHoraFin is Null"
                Dim CuentasAbiertas As Integer
                If Multicuenta = "SI" Then
                    CuentasAbiertas = CInt(DB.ObtienePrimerDatoExterna(Sentencia))
                Else
                    CuentasAbiertas = CInt(DB.ObtienePrimerDato(Sentencia))
                End If

                If CuentasAbiertas > 1 Then
                    ' Ordering by start time descending makes the first value returned the newest
                    ' open session, which is the one kept.
                    Sentencia = "Select IDSesion From Sesion Where IDUsuario ='" & IDUsuario.Replace("'", "''") & "'" & _
                                " And FechaHoraFin Is Null Order by FechaHoraInicio Desc"
                    Dim IDSesion As String
                    If Multicuenta = "SI" Then
                        IDSesion = DB.ObtienePrimerDatoExterna(Sentencia)
                    Else
                        IDSesion = DB.ObtienePrimerDato(Sentencia)
                    End If

                    Sentencia = "Update Sesion Set FechaHoraFin = GetDate() "
                    Sentencia = Sentencia & " Where IDUsuario = '" & IDUsuario.Replace("'", "''") & "' And FechaHoraFin Is Null "
                    ' The update ends every other open session of the user, so the newest session
                    ' wins over older ones.
                    Sentencia = Sentencia & " And IDSesion <>" & IDSesion
                    If Multicuenta = "SI" Then
                        Call DB.EjecutaQueryExterna(Sentencia)
                    Else
                        Call DB.EjecutaQuery(Sentencia)
                    End If
                End If

                Sentencia = "Select FechaHoraFin From Sesion Where IDSesion = '" & CStr(Val(Sesion)) & "'"
                If Multicuenta = "SI" Then
                    FechaHoraFinal = DB.ObtienePrimerDatoExterna(Sentencia)
                Else
                    FechaHoraFinal = DB.ObtienePrimerDato(Sentencia)
                End If

                ' An empty end time means this session is still open.
                If FechaHoraFinal = vbNullString Then
                    Sentencia = "Select U.Nombre + ' ' + U.ApellidoPaterno "
                    Sentencia = Sentencia & " From Usuario U Where U.IDUsuario = '" & IDUsuario.Replace("'", "''") & "'"
                    ' The name lookup always uses ObtienePrimerDato, whatever the Multicuenta
                    ' setting.
                    ValidaSesion = DB.ObtienePrimerDato(Sentencia)
                Else
                    ValidaSesion = vbNullString
                End If
            Else
                ValidaSesion = vbNullString
            End If
        Catch ex As Exception
            ' Any failure in the lookups is reported like a closed session, which the callers turn
            ' into a redirect to login.
            ValidaSesion = vbNullString
        Finally
            DB = Nothing
        End Try

    End Function

    Public Sub New()
        InicializaDecimales()
    End Sub

End Class
