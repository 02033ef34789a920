' Exposes settings read from an external XML file, plus helpers for padding strings, sending mail,
' logging errors, translating reference values and seeding default product criteria. All public
' fields are set once, in declaration order, when the module is first touched, and each one calls
' _LeerConfiguracion. That lookup is the only code that writes the shared _Err and _ErrorStr, so
' after startup those two hold the result of the last key read. ErrorInterfaz writes a row to
' BitacoraWebService and can send mail through MandaMail. MandaMail reports its own failures back
' through ErrorInterfaz with mailing turned off.
Imports System.Xml
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Configuration
Imports System.Data.SqlClient


Module General_ModuleWS
    ''' <summary>
    ''' Only _LeerConfiguracion writes these two fields, so they describe the most recent lookup and
    ''' nothing else in the module.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

    'Variables Establecidas en el Archivo de Configuracion
    Public modSumaDiasFechaFinS As Integer = _LeerConfiguracion("SumaDiasFechaFinS")
    ''' <summary>
    ''' Integer settings convert the returned string implicitly. A missing key gives Nothing, which
    ''' becomes 0, while a non-numeric value throws during module initialization.
    ''' </summary>
    Public modIDTipoBackOrder As Integer = _LeerConfiguracion("IDTipoBackOrder")
    Public modIDEstadoCalidadSalida As String = _LeerConfiguracion("IDEstadoCalidadSalida")
    Public modIDEstadoIngreso As Integer = _LeerConfiguracion("IDEstadoIngreso")
    Public modIDProcedencia As Integer = _LeerConfiguracion("IDProcedencia")
    Public modIDCondicionIngreso As Integer = _LeerConfiguracion("IDCondicionIngreso")
    Public modSumaDiasFechaFinI As Integer = _LeerConfiguracion("SumaDiasFechaFinI")


    Public modProductoConfig As String = _LeerConfiguracion("ProductoConfig")
    Public modIDTipoProducto As String = _LeerConfiguracion("IDTipoProducto")
    Public modIDDivisionProducto As String = _LeerConfiguracion("IDDivisionProducto")
    Public modIDGrupoProducto As String = _LeerConfiguracion("IDGrupoProducto")
    Public modIDFamiliaProducto As String = _LeerConfiguracion("IDFamiliaProducto")
    Public modIDLineaVenta As String = _LeerConfiguracion("IDLineaVenta")
    Public modIDUnidadProducto As String = _LeerConfiguracion("IDUnidadProducto")
    Public modIDDefinicionAlmacenaje As String = _LeerConfiguracion("IDDefinicionAlmacenaje")
    Public modIDCaducidad As String = _LeerConfiguracion("IDCaducidad")
    Public modIDRotacionABC As String = _LeerConfiguracion("IDRotacionABC")
    Public modIDUnidadCubicacion As String = _LeerConfiguracion("IDUnidadCubicacion")
    Public modSeEmpaca As String = _LeerConfiguracion("SeEmpaca")
    Public modEtiqueta As String = _LeerConfiguracion("Etiqueta")
    Public ValidaDatos As String = _LeerConfiguracion("ValidaDatos")

    Public modIDTipoDestino As Integer = _LeerConfiguracion("IDTipoDestino")
    Public modIDPrioridadDestino As Integer = _LeerConfiguracion("IDPrioridadDestino")
    Public modIDZonaDestino As Integer = _LeerConfiguracion("IDZonaDestino")
    Public modIDTipoOrigen As Integer = _LeerConfiguracion("IDTipoOrigen")
    Public modIDPrioridadOrigen As Integer = _LeerConfiguracion("IDPrioridadOrigen")
    Public modIDZonaOrigen As Integer = _LeerConfiguracion("IDZonaOrigen")

    ''' <summary>
    ''' ErrorInterfaz compares this to "SI" exactly, so any other value, lowercase or missing, turns
    ''' off error mail.
    ''' </summary>
    Public modMandaMail As String = _LeerConfiguracion("MandaMail")
    Public modServidorSMTP As String = _LeerConfiguracion("ServidorSMTP")
    Public modPuertoSMTP As Integer = _LeerConfiguracion("PuertoSMTP")
    Public modUsuarioSMTP As String = _LeerConfiguracion("UsuarioSMTP")
    Public modPasswordSMTP As String = _LeerConfiguracion("PasswordSMTP")
    Public modCorreoElectronicoDe As String = _LeerConfiguracion("CorreoElectronicoDe")
    Public modCorreoElectronicoPara As String = _LeerConfiguracion("CorreoElectronicoPara")

    Public modRutaXML As String = _LeerConfiguracion("RutaXML")

    ''' <summary>
    ''' Selects the column ReferenciaValor returns. The query matches on the other column, so
    ''' VALORWMS looks up by VALORINTERFAZ and the reverse.
    ''' </summary>
    Public Enum OpcionReferencia
        VALORINTERFAZ = 0
        VALORWMS = 1
    End Enum

    ''' <summary>
    ''' True when the last _LeerConfiguracion call found no matching key or hit an exception.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property

    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property



    ''' <summary>
    ''' Trims first, then adds cCar once per missing character, on the left when IzqDer is True. For
    ''' example, " 42 " with length 5, "0" and True gives "00042". Input already at or over nLen is
    ''' returned trimmed but not cut.
    ''' </summary>
    Public Function Rellena(ByVal Cadena As String, ByVal nLen As Integer, ByVal cCar As String, ByVal IzqDer As Boolean) As String
        Dim Ind As Integer

        Cadena = Trim(Cadena)
        ' nLen becomes the number of characters missing. When it is zero or negative, the For loop
        ' does not run.
        nLen = nLen - Len(Cadena)
        For Ind = 1 To nLen
            If IzqDer Then
                Cadena = cCar + Cadena
            Else
                Cadena = Cadena + cCar
            End If
        Next
        Return (Cadena)
    End Function

    ''' <summary>
    ''' Removes single quotes entirely, unlike ErrorInterfaz, which swaps them for "*".
    ''' </summary>
    Public Function EliminaSignos(ByVal Cadena As String) As String
        Return (Cadena.Replace("'", ""))
    End Function

    ''' <summary>
    ''' Reloads and parses the file on every call, so each field initializer reads it again. Returns
    ''' Nothing whenever no value is found.
    ''' </summary>
    Public Function _LeerConfiguracion(ByVal Elemento As String) As String
        ' This line sits outside the Try, so a missing InterfazConfig entry raises an exception
        ' here instead of being recorded in _ErrorStr.
        Dim RutaArchivo As String = System.Configuration.ConfigurationSettings.AppSettings.Item("InterfazConfig").ToString
        Dim ok As Boolean
        Dim ValorElemento As String = Nothing
        Dim i As Integer
        Try
            Dim xmlDoc As New XmlDocument
            Dim xNodos As XmlNodeList
            Dim xNodo As XmlNode
            xmlDoc.Load(RutaArchivo)
            ' Only the first appSettings element is searched. If the file has none, xNodo is
            ' Nothing and the general Catch records the exception message.
            xNodos = xmlDoc.SelectNodes("//appSettings")
            xNodo = xNodos.Item(0)
            i = 0
            ok = False
            ' buscar el registro
            While Not ok And i < xNodo.ChildNodes.Count
                With xNodo.ChildNodes(i)
                    ' A child matches only if it is an element whose first attribute is named
                    ' "key" and equals Elemento. The first match in document order wins.
                    If .NodeType = XmlNodeType.Element AndAlso
                     .Attributes.Count > 0 AndAlso
                     .Attributes(0).NodeType = XmlNodeType.Attribute AndAlso
                     .Attributes(0).LocalName = "key" AndAlso
                     .Attributes(0).Value = Elemento Then
                        ' The value is taken from the second attribute by position, whatever its
                        ' name. An element with only one attribute throws here and ends in the
                        ' Catch.
                        ValorElemento = .Attributes(1).Value
                        ok = True
                    End If
                End With
                ' The index stops advancing on a match, and ok ends the loop.
                If Not ok Then i = i + 1
            End While
            If Not ok Then _ErrorStr = "Registro no encontrado"
        Catch ex As XmlException
            ok = False
            _ErrorStr = ex.Message
        Catch ex As Exception
            ok = False
            _ErrorStr = ex.Message
        End Try

        ' Set after both the success and failure paths so the Err property reflects this call.
        _Err = Not ok

        Return ValorElemento
    End Function

    ''' <summary>
    ''' Sends from the configured sender with a CC to that same address, authenticating with the
    ''' configured user. The function returns True only once Send finishes; on any exception it
    ''' keeps its default False.
    ''' </summary>
    Public Function MandaMail(ByRef Para As String, ByRef Asunto As String,
                              ByRef Mensaje As String, Optional ByRef ArchivoAdjunto As String = "") As Boolean
        Dim cFrom As String
        Dim Smtp As SmtpClient = Nothing
        Dim Correo As MailMessage = Nothing

        Try
            cFrom = modCorreoElectronicoDe

            Smtp = New SmtpClient(modServidorSMTP, modPuertoSMTP)
            Correo = New MailMessage(cFrom, Para, Asunto, Mensaje)
            Correo.CC.Add(cFrom)

            Smtp.Credentials = New System.Net.NetworkCredential(modUsuarioSMTP,
                                                                modPasswordSMTP)
            Smtp.Send(Correo)
            MandaMail = True


            ' Setting Correo to Nothing after disposing stops the Finally block from disposing it
            ' a second time.
            Correo.Dispose()
            Correo = Nothing

        Catch Ex As Exception
            ' Passes False for mailing, so a failed send is logged but does not start another send
            ' attempt.
            ErrorInterfaz(0, Ex.Message, False)
        Finally
            If Correo IsNot Nothing Then Correo.Dispose()
            If Smtp IsNot Nothing Then Smtp.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Mail goes out first, when enabled by both the setting and the argument, and then the message
    ''' is inserted with the interface type and the server's current time.
    ''' </summary>
    Public Sub ErrorInterfaz(ByRef _IDTipoInterfaz As Integer, ByRef _Mensaje As String, Optional ByRef _MandaCorreo As Boolean = True)
        Dim _DB As New DBNew_ClassWS
        Dim _Query As String

        ' Points the connection at the interface database, where the BitacoraWebService log lives.
        _DB.CambiaCadenaConexionInterfaz()

        If modMandaMail = "SI" Then
            If _MandaCorreo Then
                MandaMail(modCorreoElectronicoPara, "Error Web Services", _Mensaje, "")
            End If
        End If

        _Query = "INSERT INTO BitacoraWebService(IDTipoInterfaz,FechaHora,Mensaje)VALUES("
        _Query = _Query & _IDTipoInterfaz.ToString & ",getdate(),'"
        ' Quotes become "*" so the message cannot end the SQL string literal early.
        _Query = _Query & _Mensaje.Replace("'", "*").Trim
        _Query = _Query & "')"
        _DB.EjecutaQuery(_Query)
        _DB = Nothing
    End Sub

    ''' <summary>
    ''' Returns the mapped value for the company and field. It falls back to ValorReferencia
    ''' unchanged when there is no match or an exception occurs.
    ''' </summary>
    Public Function ReferenciaValor(ByRef IDCompania As Integer, ByRef Campo As String, ByRef ValorReferencia As String, ByVal _OpcionReferencia As OpcionReferencia) As String
        Dim DB As New DBNew_ClassWS
        Dim Query As String = ""
        Dim IDWMS As String

        Try
            ' In VB string comparison Nothing equals "", so an empty input also skips the query
            ' and is returned as is.
            If ValorReferencia <> Nothing Then
                DB.CambiaCadenaConexionInterfaz()

                Select Case _OpcionReferencia
                    Case OpcionReferencia.VALORINTERFAZ
                        Query = "  SELECT VALORINTERFAZ"
                    Case OpcionReferencia.VALORWMS
                        Query = "  SELECT VALORWMS"
                End Select

                ' ValorReferencia and Campo are trimmed and their quotes doubled before being
                ' embedded in the query.
                Query = Query & " FROM VALORREFERENCIA(NOLOCK)WHERE IDCompania='" & IDCompania.ToString & "'"
                Query = Query & "     AND CAMPO='" & Campo.Trim.Replace("'", "''") & "' "
                Select Case _OpcionReferencia
                    Case OpcionReferencia.VALORINTERFAZ
                        Query = Query & "     AND VALORWMS='" & ValorReferencia.Trim.Replace("'", "''") & "'"
                    Case OpcionReferencia.VALORWMS
                        Query = Query & "     AND VALORINTERFAZ='" & ValorReferencia.Trim.Replace("'", "''") & "'"
                End Select
                ' For example, VALORWMS with Campo "X" and value "A1" matches VALORINTERFAZ='A1'.
                ' A returned "W9 " is trimmed to "W9".
                DB.ObtienePrimerUltimoDato(Query)

                IDWMS = DB.PrimerValorConsulta.Trim
            Else
                IDWMS = Nothing
            End If
        Catch ex As Exception
            IDWMS = Nothing
        End Try

        DB = Nothing

        ' The same Nothing-equals-empty rule applies here, so an empty mapped value also falls
        ' back to the input.
        If IDWMS = Nothing Then
            ReferenciaValor = ValorReferencia
        Else
            ReferenciaValor = IDWMS
        End If
    End Function

    ''' <summary>
    ''' Sends two INSERT…SELECT statements in one batch, both on _DB's default connection because
    ''' this method never switches to the interface connection.
    ''' </summary>
    Public Sub CargaConfiguracionProducto()
        Dim _DB As New DBNew_ClassWS
        Dim Query As String

        Query = vbTab & "INSERT INTO CriterioAlmacenaje(IDBodega,IDCompania,IDUsoUbicacion,IDTipoUbicacion,IDProducto,MezclarProducto,MezclarLote,"
        Query = Query & "   MezclarArmado,MezclarCaducidad,MezclarEstadoCalidad,MezclarTipoContenedor)"
        Query = Query & " SELECT CAA.IDBodega ,CAA.IDCompania,CAA.IDUsoUbicacion,CAA.IDTipoUbicacion,P.IDProducto,CAA.MezclarProducto,CAA.MezclarLote,"
        Query = Query & "   CAA.MezclarArmado, CAA.MezclarCaducidad, CAA.MezclarEstadoCalidad, CAA.MezclarTipoContenedor"
        Query = Query & " FROM Producto P"
        ' The join is per company, so every matching CriterioAlmacenajeAux row produces one row
        ' per product.
        Query = Query & "   " & vbTab & vbTab & "INNER JOIN CriterioAlmacenajeAux CAA On P.IDCompania=CAA.IDCompania"
        ' Only products with no CriterioAlmacenaje row for their own company receive rows. Running
        ' this again adds nothing for products already configured.
        Query = Query & " WHERE IDProducto NOT IN (SELECT IDProducto FROM CriterioAlmacenaje CA WHERE CA.IDCompania=P.IDCompania)"
        Query = Query & " INSERT INTO CriterioSurtido(IDCompania,IDProducto,AplicaTipoContenedor,TipoContenedorObligatorio,AplicaEstadoCalidad,EstadoCalidadObligatorio,AplicaLote,LoteObligatorio,"
        Query = Query & "   IDTipoLote,AplicaArmado,ArmadoObligatorio,AplicaCaducidad,CaducidadObligatoria,DiasCaducidad,GeneraMovPiezas,VerificaProductoSurtido,"
        Query = Query & "   VerificaProductoCarga,Pesar,PorcentajeCancelacion,PorcentajeSurtidoAdicional,SurtidoConCajas,SeparaLoteSurtido)"
        Query = Query & " SELECT CSA.IDCompania,P.IDProducto,CSA.AplicaTipoContenedor,CSA.TipoContenedorObligatorio,CSA.AplicaEstadoCalidad,CSA.EstadoCalidadObligatorio,CSA.AplicaLote,CSA.LoteObligatorio,"
        Query = Query & "   CSA.IDTipoLote,CSA.AplicaArmado,CSA.ArmadoObligatorio,CSA.AplicaCaducidad,CSA.CaducidadObligatoria,CSA.DiasCaducidad,CSA.GeneraMovPiezas,CSA.VerificaProductoSurtido,"
        Query = Query & "   CSA.VerificaProductoCarga, CSA.Pesar, CSA.PorcentajeCancelacion, CSA.PorcentajeSurtidoAdicional, CSA.SurtidoConCajas, CSA.SeparaLoteSurtido"
        Query = Query & " FROM Producto P"
        Query = Query & "       INNER JOIN CriterioSurtidoAux CSA On P.IDCompania=CSA.IDCompania"
        ' Same rule for CriterioSurtido, copying CriterioSurtidoAux defaults only to products that
        ' have none.
        Query = Query & " WHERE IDProducto NOT IN (SELECT IDProducto FROM CriterioSurtido CA WHERE CA.IDCompania=P.IDCompania)"
        _DB.EjecutaQuery(Query)

        ' Failures are logged under interface type 5, and mail is requested.
        If _DB.Err Then
            ErrorInterfaz(5, _DB.ErrorStr, True)
        End If

        _DB = Nothing
    End Sub

End Module
