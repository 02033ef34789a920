' Records user sessions in the sesion table: it inserts a start row, stamps an end time, and looks
' up session ids. Each database method first reads Multicuenta from ConfiguracionSistema and, when
' it is exactly "SI", sends its statement through the external variants of DBNew_Class, otherwise
' through the regular ones. Failures are caught and reported through err and errorMessage instead
' of being thrown. A caller sets IDUsuario, IP and IDRol, calls IniciaSesion, then reads the new
' id with RegresaIDSesion; to close a session it sets IDSesion and calls FinalizaSesion.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class Sesion_Class
    ''' <summary>
    ''' Set to True by a caught failure; only ValidaTok clears it, just before it calls
    ''' IniciaSesion.
    ''' </summary>
    Private _err As Boolean
    Private _errorMessage As String
    Private _IDUsuario As String
    Private _IP As String
    Private _fechaInicio As String
    Private _fechaFinal As String
    Private _IDRol As Integer
    Private _IDSesion As Integer
    Private _IDPermiso As String
    Private _page As System.Web.UI.Page

    Public Property IDSesion() As Integer
        Get
            Return Me._IDSesion
        End Get
        Set(ByVal Value As Integer)
            Me._IDSesion = Value
        End Set
    End Property

    Public Property IDRol() As Integer
        Get
            Return Me._IDRol
        End Get
        Set(ByVal Value As Integer)
            Me._IDRol = Value
        End Set
    End Property

    Public Property FechaFinal() As String
        Get
            Return Me._fechaFinal
        End Get
        Set(ByVal Value As String)
            Me._fechaFinal = Value
        End Set
    End Property

    Public Property FechaInicio() As String
        Get
            Return Me._fechaInicio
        End Get
        Set(ByVal Value As String)
            Me._fechaInicio = Value
        End Set
    End Property

    Public Property IP() As String
        Get
            Return Me._IP
        End Get
        Set(ByVal Value As String)
            Me._IP = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return Me._IDUsuario
        End Get
        Set(ByVal Value As String)
            Me._IDUsuario = Value
        End Set
    End Property

    Public ReadOnly Property errorMessage() As String
        Get
            Return Me._errorMessage
        End Get
    End Property

    Public ReadOnly Property err() As Boolean
        Get
            Return Me._err
        End Get
    End Property

    Public Sub IniciaSesion()
        Dim db As New DBNew_Class
        Dim Multicuenta As String = Nothing
        Dim query As String
        Try
            query = "Select Multicuenta From ConfiguracionSistema"
            Multicuenta = db.ObtienePrimerDato(query)

            query = "insert into sesion (IDUsuario,DireccionIP,FechahoraInicio,TipoSesion)"
            ' Single quotes are doubled, so O'Neil is stored as O''Neil. The date text is placed
            ' without quotes, so FormateaFechaHora must return a complete SQL literal. IDRol is
            ' written into the TipoSesion column.
            query = query & " values('" & Replace(IDUsuario, "'", "''") & "','" & Replace(IP, "'", "''") & "'," & General_Module.FormateaFechaHora(Date.Now) & "," & IDRol & ")"

            ' Any value other than "SI", including Nothing, routes the insert to the regular
            ' database.
            If Multicuenta = "SI" Then
                db.EjecutaQueryExterna(query)
            Else
                db.EjecutaQuery(query)
            End If

        Catch ex As Exception
            Me._err = True
            Me._errorMessage = ex.Message
        Finally
            db = Nothing
        End Try
    End Sub

    Public Sub FinalizaSesion()
        Dim db As New DBNew_Class
        Dim query As String
        Try
            query = "Select Multicuenta From ConfiguracionSistema"
            Dim Multicuenta As String = db.ObtienePrimerDato(query)


            query = "update  sesion set FechaHoraFin=" & FormateaFechaHora(Date.Now)
            ' IDSesion must be set first; left at its default of 0, only a row whose id is 0 is
            ' updated.
            query = query & " where idSesion =" & IDSesion

            If Multicuenta = "SI" Then
                db.EjecutaQueryExterna(query)
            Else
                db.EjecutaQuery(query)
            End If
        Catch ex As Exception
            Me._err = True
            Me._errorMessage = ex.Message
        Finally
            db = Nothing
            query = Nothing
        End Try
    End Sub

    Public Function obtieneIDSesion(ByVal IDUsuario As String) As Integer
        Dim db As New DBNew_Class
        Dim IDSesion As Integer = 0
        Dim query As String
        Try
            query = "Select Multicuenta From ConfiguracionSistema"
            Dim Multicuenta As String = db.ObtienePrimerDato(query)


            ' An open session is one whose FechaHoraFin is null. The user id is upper-cased before
            ' quoting, and only the first value returned is used.
            query = "select IDSesion from sesion where IDUsuario = '" & Replace(UCase(IDUsuario), "'", "''") & "' and FechaHoraFin is null"
            If Multicuenta = "SI" Then

                IDSesion = db.ObtienePrimerDatoExterna(query)
            Else
                IDSesion = db.ObtienePrimerDato(query)
            End If

        Catch ex As Exception
            ' On failure this returns 0 and fills errorMessage, but it does not set err, so
            ' callers must check for 0.
            IDSesion = 0
            Me._errorMessage = ex.Message
        Finally
            db = Nothing
            query = Nothing
        End Try
        Return IDSesion
    End Function

    ''' <summary>
    ''' Treats Tok as a user id. It returns "Demo" when no Usuario row matches or when the insert
    ''' fails; otherwise it returns the new session id as a string.
    ''' </summary>
    Public Function ValidaTok(ByVal Tok As String, ByRef ip As String)
        Dim db As New DBNew_Class
        Dim idRol As String = Nothing
        Dim query As String
        query = "Select IDTipoUsuario From Usuario where IDUsuario = '" & Replace(Tok, "'", "''") & "';"
        idRol = db.ObtienePrimerDato(query)

        ' In Visual Basic this test is also true when ObtienePrimerDato returns Nothing.
        If idRol = "" Then
            Return "Demo"
        Else
            Me._IP = ip
            ' The string is converted to Integer here; a non-numeric value throws, and this method
            ' has no Try block.
            Me._IDRol = idRol
            Me._IDUsuario = Tok
            Me._err = False
            Me.IniciaSesion()
            If Me._err Then Return "Demo"
            Return CStr(Me.RegresaIDSesion)
        End If
    End Function

    Public Function RegresaIDSesion() As Integer
        Dim db As New DBNew_Class
        Dim IDSesion As Integer = 0
        Dim query As String
        Try
            query = "Select Multicuenta From ConfiguracionSistema"
            Dim Multicuenta As String = db.ObtienePrimerDato(query)

            query = "select max(idSesion) from sesion"
            ' With IDUsuario set, this returns that user's highest session id; without it, the
            ' highest id across all users.
            If Not String.IsNullOrEmpty(Me._IDUsuario) Then query = query & " where IDUsuario = '" & Replace(Me._IDUsuario, "'", "''") & "'"
            If Multicuenta = "SI" Then

                IDSesion = db.ObtienePrimerDatoExterna(query)
            Else
                IDSesion = db.ObtienePrimerDato(query)
            End If
        Catch ex As Exception
            Me._err = True
            Me._errorMessage = ex.Message
        Finally
            db = Nothing
        End Try
        Return IDSesion
    End Function

    Public Function RegresaIDRol(ByRef IDUsuario As String) As Integer
        Dim query As String = "Select IDTipoUsuario From Usuario Where IDUsuario = '" & Replace(IDUsuario, "'", "''") & "';"
        Dim db As New DBNew_Class
        ' The first value is converted implicitly to Integer, so an empty result or non-numeric
        ' text throws to the caller.
        Return db.ObtienePrimerDato(query)
    End Function
End Class
