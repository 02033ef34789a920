' Builds a fixed-width ASCII text file from a list of field descriptors and uploads it by FTP.
' GeneraArchivo first calls FormateaLista, which rewrites each field's Valor in place through
' _FormateaDato according to its TipoDato, length and decimal count. A validation failure sets the
' inherited _Err/_ErrorStr, and the file is then not written. The header fields are joined into
' one line, and each field that holds a Detalle list becomes its own line made of that list's
' formatted values. The file is created in the configured folder, and EnviarArchivoFTP then
' uploads it and deletes the local copy. Only the first RegistroEasy_Class in the list is read.
Imports System.IO
Imports System.Text

Public Class EasyWMS_Class
    Inherits ErrorGenerica_Class

#Region "Variables"

    'Informacion a guardar 
#Region "Enums"
    ''' <summary>
    ''' This value selects the validation and padding rules in _FormateaDato. Fecha and FechaHora
    ''' share the same validation but produce different output widths.
    ''' </summary>
    Enum TipoDato
        Numerico
        Alfanumerico
        Decimales
        Fecha
        FechaHora
        Booleano
    End Enum
#End Region

    Private _NombreArchivo As String
#End Region

#Region "Propiedades"

    Public Property NombreArchivo() As String
        Get
            Return _NombreArchivo
        End Get
        Set(ByVal value As String)
            _NombreArchivo = value
        End Set
    End Property

#End Region

#Region "Funciones Privadas"

    ''' <summary>
    ''' Joins the already formatted values of one detail list into a single line. An empty list
    ''' yields Nothing, which writes as nothing.
    ''' </summary>
    Private Function _textoDetalle(ByVal _lista As List(Of VariablesEasy_Class)) As String
        Dim result As String = Nothing
        Dim i As Integer = 0
        For i = 0 To _lista.Count - 1
            result += _lista(i).Valor
        Next i

        Return result
    End Function

    Private Function _rellenaEspacios(ByVal _length As Integer) As String
        Dim result As String = Nothing
        Dim i As Integer = 0
        For i = 0 To _length - 1
            result += " "
        Next i

        Return result
    End Function


    ''' <summary>
    ''' Empty or Nothing input passes for every type except Booleano, because comparing a string
    ''' with Nothing treats Nothing as "". For example, "" passes Fecha, "12.5" passes Numerico, and
    ''' "abc" fails Numerico.
    ''' </summary>
    Private Function _ValidaTipoDatos(ByVal _cadena As String, ByVal _tipoDato As TipoDato) As Boolean
        Dim _result As Boolean = False

        Select Case _tipoDato
            Case TipoDato.Fecha
                If _cadena <> Nothing Then
                    If IsDate(_cadena) Then
                        _result = True
                    End If
                Else
                    _result = True
                End If
            Case TipoDato.FechaHora
                If _cadena <> Nothing Then
                    If IsDate(_cadena) Then
                        _result = True
                    End If
                Else
                    _result = True
                End If
            Case TipoDato.Numerico
                If _cadena <> Nothing Then
                    If IsNumeric(_cadena) Then
                        _result = True
                    End If
                Else
                    _result = True
                End If
            Case TipoDato.Decimales
                If _cadena <> Nothing Then
                    If IsNumeric(_cadena) Then
                        _result = True
                    End If
                Else
                    _result = True
                End If
            Case TipoDato.Alfanumerico
                _result = True
            Case TipoDato.Booleano
                ' IsNumeric runs first so that the numeric comparisons, which convert the string,
                ' are only reached for numeric text. "1" and "0" pass, while "2" and "" fail.
                If IsNumeric(_cadena) AndAlso (_cadena = 1 Or _cadena = 0) Then
                    _result = True
                End If
            Case Else
                _result = False
        End Select


        Return _result
    End Function

    ''' <summary>
    ''' Returns the fixed-width text for one field. On a validation failure it returns the error
    ''' message instead and sets _Err, which GeneraArchivo checks to abandon the file.
    ''' </summary>
    Private Function _FormateaDato(ByVal _cadena As String, ByVal _tipoDato As TipoDato, Optional ByVal _length As Integer = 0, Optional ByVal _decimales As Integer = 0)
        Dim _result As String = Nothing
        Dim _resultX As String = ""
        If _ValidaTipoDatos(_cadena, _tipoDato) Then

            ' Nothing is turned into "" so the padding and Split calls below work on a real
            ' string.
            If _cadena = Nothing Then _cadena = ""

            Select Case _tipoDato
                Case TipoDato.Alfanumerico
                    ' A value longer than _length is cut to _length so every later column keeps
                    ' its position.
                    _result = _cadena.PadRight(_length, " ").Substring(0, _length)
                Case TipoDato.Numerico
                    ' Only the part before the first "." is kept, left-padded with zeros, so the
                    ' value is truncated rather than rounded. For example, "42.9" with length 6
                    ' gives "000042". An integer part longer than _length is not shortened.
                    Dim _valores() = _cadena.Split(".")
                    _result = _valores(0).ToString.PadLeft(_length, "0")
                Case TipoDato.Fecha
                    ' An empty date becomes blanks of the field width. Otherwise the output is
                    ' always eight characters, whatever _length is.
                    If _cadena = "" Then
                        _result = _cadena.PadRight(_length, " ")
                    Else
                        _result = FormateaFecha(CDate(_cadena))
                    End If
                Case TipoDato.FechaHora
                    'YYYYMMDDHHMMSS
                    If _cadena = "" Then
                        ' An empty value is padded with blanks. A real value always yields
                        ' fourteen characters.
                        _result = _cadena.PadLeft(_length, " ")
                    Else
                        _result = FormateaFechaHora(CDate(_cadena))
                    End If
                Case TipoDato.Decimales
                    Try
                        ' No decimal point is written. The integer part is zero-padded to _length
                        ' minus _decimales, then the fraction is cut or zero-padded to _decimales.
                        ' For example, "3.14159" with length 8 and 2 decimals gives "000003" +
                        ' "14" = "00000314".
                        Dim _valores() = _cadena.Split(".")
                        'Evio valor entero
                        _result = _valores(0).ToString.PadLeft(_length - _decimales, "0")
                        'Evio valor decimal
                        If _valores(1).ToString.Length > _decimales Then
                            _result += _valores(1).ToString.Substring(0, _decimales)
                        Else
                            _result += _valores(1).ToString.PadRight(_decimales, "0")
                        End If
                    Catch ex As Exception

                        'genero flujo de trabajo 
                        If _cadena = "" Then
                            ' This path is reached when the value has no ".", so _valores(1) does
                            ' not exist. For example, "25" with length 6 and 2 decimals gives
                            ' "0025" + "00" = "002500", and "" gives "000000".
                            _result = _cadena.PadLeft(_length - _decimales, "0")
                            _result += _cadena.PadRight(_decimales, "0")
                        Else

                            _result = _cadena.PadLeft(_length - _decimales, "0")
                            _result += _resultX.PadRight(_decimales, "0")
                        End If
                    End Try
                Case TipoDato.Booleano
                    ' Booleano values pass through as validated and are not padded to _length.
                    _result = _cadena
                Case Else

            End Select
        Else
            ' The message becomes the field's value and _ErrorStr. A later failing field
            ' overwrites _ErrorStr, so only the last error is reported.
            _Err = True
            _ErrorStr = "El dato " & _cadena & "  no corresponde a el tipo de dato " & _tipoDato.ToString
            _result = _ErrorStr
        End If

        Return _result
    End Function

    ''' <summary>
    ''' Replaces the first four characters with "P", so "0000123" becomes "P123". Text shorter than
    ''' four characters makes Substring throw.
    ''' </summary>
    Public Function ConvierteSSCCAPallet(ByVal _palletSSCC As String) As String
        Return "P" + _palletSSCC.Substring(4, _palletSSCC.Length - 4)
    End Function

    Public Function ConviertePalletASSCC(ByVal _pallet As String) As String
        ' Drops the first character and prefixes four zeros, so "P123" becomes "0000123", the
        ' reverse of ConvierteSSCCAPallet.
        Return "0000" + _pallet.Substring(1, _pallet.Length - 1)
    End Function
    Public Function ConviertePalletASSCCEtiqueta(ByVal _pallet As String) As String
        ' Works like ConviertePalletASSCC but prefixes seven zeros, so "P123" becomes
        ' "0000000123".
        Return "0000000" + _pallet.Substring(1, _pallet.Length - 1)
    End Function


#End Region

#Region "Funciones Publicas"


    ''' <summary>
    ''' Returns "1" on success, "3 : " plus a message when writing or upload fails, or the
    ''' formatting error text when validation failed.
    ''' </summary>
    Public Function GeneraArchivo(ByVal _Lista As List(Of RegistroEasy_Class)) As String
        Dim _result As String
        Dim _wtrLinea As Integer = 0
        Dim _stream As Stream
        Dim _writer As StreamWriter
        Dim _encabezado As String = Nothing
        Dim _detalle As String = Nothing
        ' The folder setting is joined directly to the name, so it must end with a path separator
        ' for the file to land inside that folder.
        Dim _RutaArchivo As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & _NombreArchivo & ".txt"

        ' _Err is reset before formatting so that an earlier failure on this instance does not
        ' block this file.
        _Err = False
        FormateaLista(_Lista)

        If Not _Err Then
            ' File.Create overwrites any existing file with the same name.
            _stream = File.Create(_RutaArchivo)
            _writer = New StreamWriter(_stream, Encoding.ASCII)

            Try
                For _wtrLinea = 0 To _Lista(0).Registro.Count - 1
                    If _Lista(0).Registro(_wtrLinea).Detalle Is Nothing Then
                        _encabezado += _Lista(0).Registro(_wtrLinea).Valor
                    Else
                        ' Each detail field adds a CRLF before its line, so the file begins with
                        ' the header line and has no trailing newline.
                        _detalle &= vbCrLf & _textoDetalle(_Lista(0).Registro(_wtrLinea).Detalle)
                    End If
                Next _wtrLinea
                _writer.Write(_encabezado)
                If _detalle <> Nothing Then _writer.Write(_detalle)
                ' The writer is closed before upload to flush the data and release the file, which
                ' EnviarArchivoFTP then reads and deletes.
                _writer.Close()
                _Err = False

                If Me.EnviarArchivoFTP(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0), _NombreArchivo & ".txt") Then
                    _result = "1"
                Else
                    ' The local file is deleted only after a successful upload, so on this path it
                    ' stays on disk.
                    _result = "3 : No se pudo subir el archivo"
                End If

            Catch ex As Exception
                ' Closing here releases the file handle even when writing or upload threw.
                _writer.Close()
                _Err = True
                _ErrorStr = ex.Message
                _result = "3 : " & ex.Message
            End Try
        Else
            _Err = True
            _result = _ErrorStr
        End If

        Return _result
    End Function

    ''' <summary>
    ''' Produces eight zero-padded digits for year, month and day with no separators.
    ''' </summary>
    Public Function FormateaFecha(ByVal Fecha As Date) As String
        Dim _resultado As String
        _resultado = Format(Year(Fecha), "0000") & Format(Month(Fecha), "00") & Format(Day(Fecha), "00")
        Return _resultado
    End Function

    ''' <summary>
    ''' Produces fourteen digits, with the time in 24-hour form because Hour returns 0 to 23.
    ''' </summary>
    Public Function FormateaFechaHora(ByVal Fecha As Date) As String
        Dim _resultado As String
        _resultado = Format(Year(Fecha), "0000") & Format(Month(Fecha), "00") & Format(Day(Fecha), "00") _
        & Format(Hour(Fecha), "00") & Format(Minute(Fecha), "00") & Format(Second(Fecha), "00")
        Return _resultado
    End Function

    ''' <summary>
    ''' Overwrites every Valor with its formatted form, so a second call re-formats text that is
    ''' already padded. An exception, for example from an empty list, is recorded in _Err/_ErrorStr
    ''' instead of propagating.
    ''' </summary>
    Public Sub FormateaLista(ByRef _lista As List(Of RegistroEasy_Class))
        Dim _wtrLinea As Integer = 0
        Dim _wtrDetalle As Integer = 0
        Try
            For _wtrLinea = 0 To _lista(0).Registro.Count - 1
                If _lista(0).Registro(_wtrLinea).Detalle Is Nothing Then
                    _lista(0).Registro(_wtrLinea).Valor = _FormateaDato(_lista(0).Registro(_wtrLinea).Valor, _lista(0).Registro(_wtrLinea).Formato, _lista(0).Registro(_wtrLinea).Longitud, _lista(0).Registro(_wtrLinea).Decimales)
                Else
                    ' Only one level is walked: the items of a Detalle are formatted, but any
                    ' lists nested inside them are not.
                    For _wtrDetalle = 0 To _lista(0).Registro(_wtrLinea).Detalle.Count - 1
                        _lista(0).Registro(_wtrLinea).Detalle(_wtrDetalle).Valor = _FormateaDato(_lista(0).Registro(_wtrLinea).Detalle(_wtrDetalle).Valor, _lista(0).Registro(_wtrLinea).Detalle(_wtrDetalle).Formato, _lista(0).Registro(_wtrLinea).Detalle(_wtrDetalle).Longitud, _lista(0).Registro(_wtrLinea).Detalle(_wtrDetalle).Decimales)
                    Next _wtrDetalle
                End If

            Next _wtrLinea
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Uploads OrigenArchivo &amp; NombreArchivo to the configured server under the same name,
    ''' using credentials from app settings. If reading, sending or the server response fails, it
    ''' returns False instead of throwing.
    ''' </summary>
    Public Function EnviarArchivoFTP(ByVal OrigenArchivo As String, ByVal NombreArchivo As String) As Boolean

        Dim User As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("userFTP").GetValue(0)
        Dim Pass As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("passFTP").GetValue(0)

        'Creamos una conexión al objeto FTP de la ruta
        Dim conn As System.Net.FtpWebRequest = System.Net.WebRequest.Create(System.Configuration.ConfigurationSettings.AppSettings.GetValues("serverFTP").GetValue(0) & NombreArchivo)
        ' Setting the proxy to Nothing sends the request directly, without any default proxy.
        conn.Proxy = Nothing
        'Agregamos las credenciales
        conn.Credentials = New System.Net.NetworkCredential(User, Pass)

        'Establecemos que se guardara un archivo
        conn.Method = System.Net.WebRequestMethods.Ftp.UploadFile

        Dim fileContents As Byte()

        Try
            'Conseguimos el archivo en bytes
            fileContents = System.IO.File.ReadAllBytes(OrigenArchivo & NombreArchivo)
            'Copiamos la información al stream de conexión y cerramos
            Dim str As System.IO.Stream = conn.GetRequestStream()
            Try
                str.Write(fileContents, 0, fileContents.Length)
            Finally
                str.Close()
                str.Dispose()
            End Try
            ' GetResponse completes the transfer and throws if the server rejects it, so the
            ' delete below runs only after the server has accepted the file.
            conn.GetResponse().Close()

            System.IO.File.Delete(OrigenArchivo & NombreArchivo)

            'todo ha salido bien 
            Return True

        Catch ex As Exception
            ' Abort releases the connection so a failed request does not keep it open.
            conn.Abort()
            Return False
        End Try

    End Function

#End Region

End Class
