' Checks whether the installed licence allows another session, and exposes licence details read
' from encrypted configuration values. controlLicencias picks the external or local database from
' the Multicuenta setting. It decrypts the first row of the licencias table through
' StringCrypto.DecryptString and splits it by commas into the client, sub-client, seat-count and
' expiry properties. It then compares open sessions against the seat count, leaving a message in
' LicenciasError whenever it returns False. The shared lic* functions each decrypt an AppSettings
' entry and return it whole, return a substring of it, or parse a number from it.
Imports System.Configuration
Public Class Licencia_Class
    ''' <summary>
    ''' _IDCliente, _IDSubliente, _Licencias and _FechaCaducidad are filled by controlLicencias from
    ''' the decrypted licence record; the other fields change only through their properties.
    ''' </summary>
    Private _IDCliente As Integer
    Private _IDSubliente As Integer
    Private _FechaCaducidad As DateTime
    Private _Licencias As Integer
    Private _Clave As String
    Private _IDUsuario As String
    Private _Actualizacion As String
    ''' <summary>
    ''' Holds the reason for the last False result of controlLicencias; a successful check does not
    ''' clear it.
    ''' </summary>
    Private _LicenciasError As String

    Public Property IDCliente() As Integer
        Get
            Return _IDCliente
        End Get
        Set(ByVal Value As Integer)
            _IDCliente = Value
        End Set
    End Property
    Public Property IDSubliente() As Integer
        Get
            Return _IDSubliente
        End Get
        Set(ByVal Value As Integer)
            _IDSubliente = Value
        End Set
    End Property
    Public Property FechaCaducidad() As DateTime
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As DateTime)
            _FechaCaducidad = Value
        End Set
    End Property
    Public Property Licencias() As Integer
        Get
            Return _Licencias
        End Get
        Set(ByVal Value As Integer)
            _Licencias = Value
        End Set
    End Property
    Public Property Clave() As Integer
        Get
            Return (_Clave)
        End Get
        Set(ByVal Value As Integer)
            _Clave = (Value)
        End Set
    End Property
    Public Property IDUsuario() As Integer
        Get
            Return (_IDUsuario)
        End Get
        Set(ByVal Value As Integer)
            _IDUsuario = (Value)
        End Set
    End Property
    Public Property Actualizacion() As Integer
        Get
            Return (_Actualizacion)
        End Get
        Set(ByVal Value As Integer)
            _Actualizacion = (Value)
        End Set
    End Property
    Public Property LicenciasError() As String
        Get
            Return _LicenciasError
        End Get
        Set(ByVal Value As String)
            _LicenciasError = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when a licence row exists, its expiry date is today or later, and the
    ''' count of sessions with no end time is below the licensed seat count. Every failure path sets
    ''' LicenciasError and returns False instead of throwing; errors from decrypting or parsing
    ''' reach the outer Catch, which stores the exception's message.
    ''' </summary>
    Public Function controlLicencias() As Boolean
        Dim DSConsulta As DataSet
        Dim resultado As Boolean = False
        Dim Sql As String = Nothing
        Dim db As New DBNew_Class
        Dim sesionesAbiertas As Integer = 0
        Dim CrytoString As New StringCrypto
        Dim Licencia As String
        ' bandera turns False when the licence table cannot be read, so every check below is
        ' skipped and the installation message is kept.
        Dim bandera As Boolean = True
        Dim valida As String = Nothing
        Try

            ' Any failure reading the Multicuenta setting or the licence table is reported as no
            ' licence installed rather than as the raw exception.
            Try
                Sql = "Select Multicuenta From ConfiguracionSistema"
                valida = db.ObtienePrimerDato(Sql)
                ' "SI" routes both the licence query and the session count to the external
                ' connection; any other value, including Nothing, uses the local one.
                If (valida = "SI") Then
                    DSConsulta = db.ObtienConsultaExterna("select * from licencias")
                Else
                    DSConsulta = db.ObtienConsulta("select * from licencias")
                End If
            Catch exec As Exception
                resultado = False
                bandera = False
                LicenciasError = "No se ha instalado una licencia."
            End Try
            If bandera = True Then
                If DSConsulta.Tables(0).Rows.Count > 0 Then
                    ' Only the first row is used; its Licencia column decrypts to a
                    ' comma-separated record.
                    Licencia = StringCrypto.DecryptString(DSConsulta.Tables(0).Rows(0).Item("Licencia").ToString)
                    Dim arrLicencia = Licencia.Split(",")
                    Dim tmp = UBound(arrLicencia)

                    ' Fields come from positions 1 to 4, so position 0 is not read. A record such
                    ' as "x,12,3,5,<expiry>" gives client 12, sub-client 3 and 5 seats. A record
                    ' with fewer than five parts raises an index error, which the outer handler
                    ' catches.
                    IDCliente = CInt(arrLicencia(1).ToString())
                    IDSubliente = CInt(arrLicencia(2).ToString())
                    Licencias = CInt(arrLicencia(3).ToString())
                    ' CDate interprets the text using the current culture's date format.
                    FechaCaducidad = CDate(arrLicencia(4).ToString())

                    ' DateTime.Today is midnight, so a licence whose expiry is today's date still
                    ' passes.
                    If FechaCaducidad >= DateTime.Today Then

                        If (valida = "SI") Then
                            ' Every Sesion row with a null fechahorafin counts as open; the count
                            ' is converted implicitly to Integer.
                            sesionesAbiertas = db.ObtienePrimerDatoExterna("select count(*) from Sesion where fechahorafin is null")
                        Else
                            sesionesAbiertas = db.ObtienePrimerDato("select count(*) from Sesion where fechahorafin is null")
                        End If

                        ' The comparison is strict. With 5 seats, 4 open sessions pass, and a
                        ' fifth login is refused because 5 < 5 is False.
                        If sesionesAbiertas < Me.Licencias Then
                            resultado = True
                        Else
                            resultado = False
                            LicenciasError = "Ha superado el límite de usuarios concurrentes."
                        End If

                    Else
                        resultado = False
                        LicenciasError = "La licencia ha expirado."
                    End If

                Else
                    resultado = False
                    LicenciasError = "No se puede obtener los detalles de la licencia."
                End If

            End If

        Catch ex As Exception
            resultado = False
            Me.LicenciasError = ex.Message
        Finally
            ' Runs on every path; it only drops the references and closes nothing.
            db = Nothing
            DSConsulta = Nothing
        End Try


        Return resultado
    End Function


#Region "Licencia"
    '****************************************************************************
    ' Versión de la licencia:
    '               0           Demo
    '               1           Administrativa
    '               2           Administrativa con Restaurantes
    '               3           Hoteles
    '               7           MultiPos
    ' 			3+7   Hoteles Integrados
    '               9           Integrado BelbeBex
    '
    ' Validez de la instalación original:
    '               NO          No puede tener rastreos
    '               SI          Puede tener rastreos
    '
    ' Estado de la licencia:
    '               PERMANENTE          No caduca
    '               PARTE               Caduca
    '
    '****************************************************************************

    Public Shared Function validaOriginal() As Boolean
        '****************************************************************************
        ' Procedimiento : validaOriginal
        ' Valida si la instalación es original (sin tampering)
        '****************************************************************************
        Return (True)
    End Function

    Public Shared Function licCompleta() As Boolean
        '****************************************************************************
        ' Procedimiento : licCompleta
        ' Regresa si la licencia no se puede modificar por menu
        '****************************************************************************
        Return (True)
    End Function

    ''' <summary>
    ''' Takes the first value of the LicVersion app setting and decrypts it. If the key is absent,
    ''' GetValues returns Nothing and the call throws.
    ''' </summary>
    Public Shared Function licVersion() As String
        '****************************************************************************
        ' Procedimiento : licVersion
        ' Regresa el tipo de licencia que se está utilizando
        '****************************************************************************
        Return (StringCrypto.DecryptString(ConfigurationSettings.AppSettings.GetValues("LicVersion").GetValue(0)))
    End Function

    Public Shared Function licVigencia() As String
        '****************************************************************************
        ' Procedimiento : licVigencia
        ' Regresa el status de la licencia (permanente / rentada)
        '****************************************************************************
        Return (StringCrypto.DecryptString(ConfigurationSettings.AppSettings.GetValues("LicVigencia").GetValue(0)))
    End Function
    ''' <summary>
    ''' Reads the same LicVigencia setting as licVigencia, but returns the decrypted text from
    ''' character 20 onward (Mid is 1-based). Text of fewer than 20 characters yields an empty
    ''' string.
    ''' </summary>
    Public Shared Function licFechaVigencia() As String
        '****************************************************************************
        ' Procedimiento : licFechaVigencia
        ' Regresa La Fecha de la vigencia de la licencia cuando se renta 
        '****************************************************************************
        Return (Mid(StringCrypto.DecryptString(ConfigurationSettings.AppSettings.GetValues("LicVigencia").GetValue(0)), 20))
    End Function

    Public Shared Function licVigente() As Boolean
        '****************************************************************************
        ' Procedimiento : licVigente
        ' Funcion que regresa si la licencia está vigente en su uso
        '****************************************************************************

        Dim dtFecha As Date
        Dim sFecha As String

        Dim iDias As Integer

        sFecha = licFechaVigencia()

        ' The exact text "Permanente" after that prefix skips the date check entirely.
        If sFecha = "Permanente" Then
            'Vigente
            Return (True)
        End If

        ' First tries a direct conversion of sFecha; the preceding fixed assignment is overwritten
        ' when that conversion succeeds.
        Try
            dtFecha = CDate("31/12/2005")
            dtFecha = sFecha
        Catch exec As Exception
            ' On failure, characters 1-2, 4-5 and 7-10 are taken as month, day and year and
            ' reassembled day-first as DD/MM/YYYY before conversion.
            Dim sMes As String = Mid(sFecha, 1, 2)
            Dim sDia As String = Mid(sFecha, 4, 2)
            Dim sAnio As String = Mid(sFecha, 7, 4)
            dtFecha = sDia & "/" & sMes & "/" & sAnio
        Finally
            ' Because this is in Finally, the day difference is computed after either branch. If
            ' the fallback conversion also throws, this still runs and the exception then
            ' propagates. DateDiff by day counts calendar-day boundaries, so the time part of Now
            ' does not change the result.
            Dim NowTime As New Date
            NowTime = Now
            iDias = DateDiff(DateInterval.Day, NowTime, dtFecha)
        End Try

        ' iDias is 0 on the expiry day itself, so the licence stays valid through that whole day.
        If iDias >= 0 Then
            ' Vigente
            Return (True)
        Else
            ' No vigente
            Return (False)
        End If


    End Function

    Public Shared Function licContrato() As String
        '****************************************************************************
        ' Procedimiento : licContrato
        ' Fcion que regresa el número de contrato asignado al cliente
        '****************************************************************************
        Return (StringCrypto.DecryptString(ConfigurationSettings.AppSettings.GetValues("LicContrato").GetValue(0)))
    End Function

    Public Shared Function licFactura() As String
        '****************************************************************************
        ' Procedimiento : licFactura
        ' Regresa los datos de la factura de la licencia
        '****************************************************************************
        Return (StringCrypto.DecryptString(ConfigurationSettings.AppSettings.GetValues("LicFactura").GetValue(0)))
    End Function
    ''' <summary>
    ''' Decrypts LicFactura, drops its first 29 characters, and parses the text before the first
    ''' "Numero" as the user count. For example, remaining text "25Numero..." gives 25.
    ''' </summary>
    Public Shared Function licUsuarios() As Integer
        '****************************************************************************
        ' Procedimiento : licUsuarios
        ' Funcion que regresa el número máximo de usuarios que puede acceder 
        ' concurrentemente a BelbeBex.
        '****************************************************************************
        Dim sCadena As String
        Dim iEnglon As Integer

        'Encontrar la posición de la palabra NUMERO
        sCadena = (ConfigurationSettings.AppSettings.GetValues("LicFactura").GetValue(0))
        sCadena = StringCrypto.DecryptString(sCadena)
        sCadena = Mid(sCadena, 30)
        ' If "Numero" is absent, InStr returns 0 and the Mid call below receives a length of -1,
        ' which raises an error.
        iEnglon = InStr(sCadena, "Numero")

        sCadena = Mid(sCadena, 1, iEnglon - 1)

        Return (CInt(sCadena))

    End Function
    ''' <summary>
    ''' Decrypts LicFactura and parses everything after the phrase "Numero de bodegas licenciadas"
    ''' as the warehouse count.
    ''' </summary>
    Public Shared Function licBodegas() As Integer
        '****************************************************************************
        ' Procedimiento : licBodegas
        ' Funcion que regresa el número máximo de bodegas que permiten capturar 
        ' operacion de entradas, traspasos y reubicaciones.
        '****************************************************************************
        Dim sCadena As String
        Dim iEnglon As Integer

        'Encontrar la posición de la palabra NUMERO
        sCadena = StringCrypto.DecryptString(ConfigurationSettings.AppSettings.GetValues("LicFactura").GetValue(0))
        ' The phrase is 29 characters long, so adding 30 skips it plus one separator character.
        ' For example, "...licenciadas=8" gives 8. If the phrase is missing, InStr returns 0 and
        ' parsing starts at character 30 instead.
        iEnglon = InStr(sCadena, "Numero de bodegas licenciadas") + 30
        sCadena = Mid(sCadena, iEnglon)

        Return (CInt(sCadena))
    End Function
#End Region


End Class
