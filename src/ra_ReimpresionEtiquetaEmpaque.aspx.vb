' Reprints a packing label for a master label typed into the entry form. Page_Load shows either
' the entry form or a message form, depending on whether the request carries a Mensaje value.
' cmdAceptarEtiqEmpaque_Click runs one query across the warehouse tables, reads the first row of
' the result and hands its fields to GeneraEtiqueta. GeneraEtiqueta forwards them to
' GeneraEtiqueta_Class.ReimprimeEtiquetaEmpaque. Results come back to the user as redirects to
' this same page: with a Mensaje text on failure, and without one on success. The next request's
' Page_Load turns those into the right form.
Imports System.Data.SqlTypes
Imports ClsLibInventario
Imports ClsLibBase
Imports ClsLibVenta
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.UI
Imports System.Web.UI.WebControls
''' <summary>
''' Keeps no fields, so nothing carries over between requests; each click builds its own DBNew_Class
''' and GeneraEtiqueta_Class.
''' </summary>
Public Class ra_ReimpresionEtiquetaEmpaque
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs on every request, postbacks included, so the visible form is chosen again each time.
    ''' The presence test looks through the whole Request collection, while the shown text is read
    ''' from the query string.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A Mensaje value switches the page to the message form; it is HTML-encoded because it
        ' arrives in the query string.
        If Not IsNothing(Request("Mensaje")) Then
            frmSolicitaEtiquetaEmpaque.Visible = False
            frmMuestraMensaje.Visible = True
            lblMensaje.Text = Server.HtmlEncode(Page.Request.QueryString("Mensaje").Trim)
        Else
            frmSolicitaEtiquetaEmpaque.Visible = True
            frmMuestraMensaje.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Only the first row of the result is used. The ORDER BY makes that the lowest output
    ''' document, then packing label, then master label. Any further rows, such as other documents
    ''' sharing the master label, are ignored.
    ''' </summary>
    Protected Sub cmdAceptarEtiqEmpaque_Click(sender As Object, e As EventArgs) Handles cmdAceptarEtiqEmpaque.Click
        Dim DB As DBNew_Class = New DBNew_Class()
        Dim dts As DataSet
        Dim sSql As String
        Dim lngIDBodega, lngIDCompania As Long
        Dim strNombreCompania As String
        Dim strIDDocumentoSalida, strEtiquetaMaestra, strIDDestino, strNombreDestino, strEtiquetaEmpaque, strIDTipoSalida, strIDAnden As String
        Dim strCalleNumero, strColoniaPoblacion, strDelegacionMunicipio, strEstadoFederativo, strCodigoPostal, strPesoTeorico, strPesoBascula As String
        Dim strNombreTipoSalida As String 'NUEVO
        Dim dtFechaHora As Date 'NUEVO
        Dim strTelefono, strRFC As String 'NUEVO
        Dim strNombreBascula As String 'NUEVOs 

        ' Finds every packing label under the entered master label, then returns one row per
        ' output document, packing label and master label. Single quotes in the input are doubled
        ' so the text stays inside the SQL literal, e.g. AB'1 becomes 'AB''1'.
        sSql = "  SELECT RS.IDBODEGA,RS.IDCOMPANIA,C.NOMBRE NOMBRECOMPANIA,RS.ETIQUETAMAESTRA,RS.IDDOCUMENTOSALIDA,D.IDDESTINO,D.NOMBRE NOMBREDESTINO,COUNT(*)NOPRODUCTOS,RS.ETIQUETAEMPAQUE," & vbCrLf & _
                        "     DS.IDTIPOSALIDA,DE.IDANDEN,D.CALLENUMERO,D.COLONIAPOBLACION,D.DELEGACIONMUNICIPIO,D.ESTADOFEDERATIVO,D.CODIGOPOSTAL," & vbCrLf & _
                        "     ISNULL(SUM(RS.CANTIDADSURTIDA*ISNULL(P.PESO,1)),0)PESOTEORICO,ISNULL(EE.PESO,0)PESOBASCULA,TS.NOMBRE NOMBRETIPOSALIDA," & vbCrLf & _
                        "     D.TELEFONO1 TELEFONO,D.RFC,MAX(TC.FECHAHORA)FECHAHORA,BS.Nombre NOMBREBASCULA,DE.IDEMBARQUE,MAX(DetS.Observacion)OBSERVACION," & vbCrLf & _
                        "     MAX(DetS.Nota1)NOTA1,MAX(DetS.Nota2)NOTA2,MAX(DetS.FacturaCliente)FACTURACLIENTE," & vbCrLf & _
                        "     (SELECT TOP 1 IDUSUARIO FROM TRANSCONJUNTO(NOLOCK)WHERE IDTIPOTRANSACCION IN(5,42) AND IDCONJUNTO IN(SELECT RS.IDCONJUNTO FROM REGISTROSURTIDO RS(NOLOCK)WHERE ETIQUETAMAESTRA='" & Replace(txtEtiquetaEmpaque.Text, "'", "''") & "'))USUARIOSURTIO" & vbCrLf & _
                     " FROM REGISTROSURTIDO RS(NOLOCK)" & vbCrLf & _
                     " 	INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA AND DS.IDCOMPANIA=RS.IDCOMPANIA AND DS.IDBODEGA=RS.IDBODEGA" & vbCrLf & _
                     " 	INNER JOIN DETALLEEMBARQUE DE(NOLOCK)ON DE.IDEMBARQUE=RS.IDEMBARQUE AND DE.IDDETALLEEMBARQUE=RS.IDDETALLEEMBARQUE " & vbCrLf & _
                        "     INNER JOIN DETALLESALIDA DetS(NOLOCK)ON DetS.IDDocumentoSalida=RS.IDDocumentoSalida AND DetS.IDDetalleSalida=RS.IDDetalleSalida AND DetS.IDSubDetalleSalida=RS.IDSubDetalleSalida" & vbCrLf & _
                      " 	INNER JOIN DESTINO D(NOLOCK)ON D.IDDESTINO=DS.IDDESTINO" & vbCrLf & _
                      "     INNER JOIN PRODUCTO P(NOLOCK)ON P.IDPRODUCTO=RS.IDPRODUCTO AND P.IDCOMPANIA=RS.IDCOMPANIA" & vbCrLf & _
                      "     INNER JOIN COMPANIA C(NOLOCK)ON C.IDCOMPANIA=RS.IDCOMPANIA" & vbCrLf & _
                      "     INNER JOIN TIPOSALIDA TS(NOLOCK) ON TS.IDTIPOSALIDA=DS.IDTIPOSALIDA" & vbCrLf & _
                      "    	INNER JOIN ETIQUETAEMPAQUE EE(NOLOCK) ON EE.ETIQUETAEMPAQUE=RS.ETIQUETAMAESTRA" & vbCrLf & _
                     "     LEFT JOIN BASCULA BS(NOLOCK) ON BS.IDBASCULA=EE.IDBASCULA AND BS.IDBODEGA=RS.IDBODEGA" & vbCrLf & _
                      "     LEFT JOIN TRANSCONJUNTO TC(NOLOCK) ON TC.IDDOCUMENTOSALIDA=DS.IDDOCUMENTOSALIDA" & vbCrLf & _
                      "     AND TC.IDCONJUNTO=RS.IDCONJUNTO  AND  TC.IDTipoTransaccion=66 " & vbCrLf & _
                      " WHERE RS.ETIQUETAEMPAQUE IN (SELECT RS.ETIQUETAEMPAQUE FROM REGISTROSURTIDO RS(NOLOCK) " & vbCrLf & _
                      " 	WHERE ETIQUETAMAESTRA='" & Replace(txtEtiquetaEmpaque.Text, "'", "''") & "') " & vbCrLf & _
                      " GROUP BY RS.IDBODEGA,RS.IDCOMPANIA,C.NOMBRE,RS.ETIQUETAMAESTRA,RS.IDDOCUMENTOSALIDA,D.IDDESTINO,D.NOMBRE,RS.ETIQUETAEMPAQUE," & vbCrLf & _
                        "     DS.IDTIPOSALIDA,DE.IDANDEN,D.CALLENUMERO,D.COLONIAPOBLACION,D.DELEGACIONMUNICIPIO,D.ESTADOFEDERATIVO,D.CODIGOPOSTAL," & vbCrLf & _
                        "     ISNULL(EE.PESO,0), TS.NOMBRE,D.TELEFONO1,D.RFC,BS.Nombre,DE.IDEMBARQUE" & vbCrLf & _
                      " ORDER BY RS.IDDOCUMENTOSALIDA ASC, RS.ETIQUETAEMPAQUE ASC, RS.ETIQUETAMAESTRA ASC" & vbCrLf

        ' PESOTEORICO sums the supplied quantity times the product weight, using 1 where a product
        ' has no weight. For example, 3 units at 2.5 plus 4 units with no weight give 7.5 + 4 =
        ' 11.5. PESOBASCULA comes from the ETIQUETAEMPAQUE row matched on the master label.
        ' FECHAHORA is the latest type-66 transaction. The notes, observation and invoice are
        ' taken as MAX over the grouped rows. USUARIOSURTIO is a TOP 1 without ORDER BY over type
        ' 5 or 42 transactions, so which user is picked is not fixed.
        dts = DB.ObtienConsulta(sSql)

        ' No table at all is treated as a failed query, as opposed to a query that found no rows.
        If dts.Tables.Count > 0 Then
            ' Zero rows also result when any inner-joined table has no match, for example a master
            ' label with no ETIQUETAEMPAQUE row, or a product or destination that cannot be found.
            ' Such labels get the "cannot be reprinted" message rather than the error message.
            If dts.Tables(0).Rows.Count > 0 Then
                ' Object values are converted to Long implicitly at run time. These key columns
                ' come straight from REGISTROSURTIDO and are part of the GROUP BY.
                lngIDBodega = dts.Tables(0).Rows(0)("IDBODEGA")
                lngIDCompania = dts.Tables(0).Rows(0)("IDCOMPANIA")
                ' IIf always evaluates both branches. That is harmless here, because indexing a
                ' null column yields DBNull.Value rather than throwing. Only the IsNull test
                ' decides whether Nothing is stored.
                strNombreCompania = IIf(dts.Tables(0).Rows(0).IsNull("NOMBRECOMPANIA"), Nothing, dts.Tables(0).Rows(0)("NOMBRECOMPANIA"))
                ' These columns are read without a null check; a null value cannot be converted to
                ' String and would throw.
                strIDDocumentoSalida = dts.Tables(0).Rows(0)("IDDOCUMENTOSALIDA")
                strEtiquetaMaestra = dts.Tables(0).Rows(0)("ETIQUETAMAESTRA")
                strIDDestino = dts.Tables(0).Rows(0)("IDDESTINO")
                strNombreDestino = dts.Tables(0).Rows(0)("NOMBREDESTINO")
                strEtiquetaEmpaque = dts.Tables(0).Rows(0)("ETIQUETAEMPAQUE")
                strIDTipoSalida = dts.Tables(0).Rows(0)("IDTIPOSALIDA")
                strIDAnden = dts.Tables(0).Rows(0)("IDANDEN")
                ' Address parts may stay Nothing and are passed on that way to the label class.
                strCalleNumero = IIf(dts.Tables(0).Rows(0).IsNull("CALLENUMERO"), Nothing, dts.Tables(0).Rows(0)("CALLENUMERO"))
                strColoniaPoblacion = IIf(dts.Tables(0).Rows(0).IsNull("COLONIAPOBLACION"), Nothing, dts.Tables(0).Rows(0)("COLONIAPOBLACION"))
                strDelegacionMunicipio = IIf(dts.Tables(0).Rows(0).IsNull("DELEGACIONMUNICIPIO"), Nothing, dts.Tables(0).Rows(0)("DELEGACIONMUNICIPIO"))
                strEstadoFederativo = IIf(dts.Tables(0).Rows(0).IsNull("ESTADOFEDERATIVO"), Nothing, dts.Tables(0).Rows(0)("ESTADOFEDERATIVO"))
                strCodigoPostal = IIf(dts.Tables(0).Rows(0).IsNull("CODIGOPOSTAL"), Nothing, dts.Tables(0).Rows(0)("CODIGOPOSTAL"))
                ' Both weights fall back to "0" instead of Nothing, so the label always gets a
                ' number.
                strPesoTeorico = IIf(dts.Tables(0).Rows(0).IsNull("PESOTEORICO"), "0", dts.Tables(0).Rows(0)("PESOTEORICO"))
                strPesoBascula = IIf(dts.Tables(0).Rows(0).IsNull("PESOBASCULA"), "0", dts.Tables(0).Rows(0)("PESOBASCULA"))
                ' These names differ in case from the query aliases, for example NombreTipoSalida
                ' against NOMBRETIPOSALIDA. The lookup still succeeds because DataRow column
                ' lookup falls back to a case-insensitive match.
                strNombreTipoSalida = IIf(dts.Tables(0).Rows(0).IsNull("NombreTipoSalida"), Nothing, dts.Tables(0).Rows(0)("NombreTipoSalida"))
                strTelefono = IIf(dts.Tables(0).Rows(0).IsNull("Telefono"), Nothing, dts.Tables(0).Rows(0)("Telefono"))
                strRFC = IIf(dts.Tables(0).Rows(0).IsNull("RFC"), Nothing, dts.Tables(0).Rows(0)("RFC"))
                ' Assigning Nothing to a Date gives its default value, not an empty date.
                dtFechaHora = IIf(dts.Tables(0).Rows(0).IsNull("FechaHora"), Nothing, dts.Tables(0).Rows(0)("FechaHora"))
                strNombreBascula = IIf(dts.Tables(0).Rows(0).IsNull("NombreBascula"), Nothing, dts.Tables(0).Rows(0)("NombreBascula"))
                'NUEVOS PARAMETROS PARA IMPRIMIR LOS DATOS EN ALGUN CASO TRAEN INFORMACION.

                Dim stridembarque As String
                Dim strobservacion As String
                Dim strnota1 As String
                Dim strnota2 As String
                Dim strfacturacliente As String
                Dim strusuariosurtio As String
                ' These six values are passed ByRef to GeneraEtiqueta and on to
                ' ReimprimeEtiquetaEmpaque. They are not read again in this method after the call.
                stridembarque = IIf(dts.Tables(0).Rows(0).IsNull("IDEmbarque"), Nothing, dts.Tables(0).Rows(0)("IDEmbarque"))
                strobservacion = IIf(dts.Tables(0).Rows(0).IsNull("Observacion"), Nothing, dts.Tables(0).Rows(0)("Observacion"))
                strnota1 = IIf(dts.Tables(0).Rows(0).IsNull("Nota1"), Nothing, dts.Tables(0).Rows(0)("Nota1"))
                strnota2 = IIf(dts.Tables(0).Rows(0).IsNull("Nota2"), Nothing, dts.Tables(0).Rows(0)("Nota2"))
                strfacturacliente = IIf(dts.Tables(0).Rows(0).IsNull("FacturaCliente"), Nothing, dts.Tables(0).Rows(0)("FacturaCliente"))
                ' The UsuarioSurtio column is the subquery result keyed on the same master label
                ' text. It is null when no matching transaction exists.
                strusuariosurtio = IIf(dts.Tables(0).Rows(0).IsNull("UsuarioSurtio"), Nothing, dts.Tables(0).Rows(0)("UsuarioSurtio"))

                ' A reprint is always issued as a single label, numbered 1 of 1.
                GeneraEtiqueta(lngIDBodega, lngIDCompania, strNombreCompania, strIDDocumentoSalida, strEtiquetaMaestra, strIDDestino, strNombreDestino, strEtiquetaEmpaque, strIDTipoSalida, strIDAnden, strCalleNumero, strColoniaPoblacion, strDelegacionMunicipio, strEstadoFederativo, strCodigoPostal, strPesoTeorico, strPesoBascula, _
                1, 1, strNombreTipoSalida, dtFechaHora, strTelefono, strRFC, strNombreBascula, stridembarque, strobservacion, strnota1, strnota2, strfacturacliente, strusuariosurtio)
            Else
                ' Redirect ends the request here, so the redirect after this block runs only after
                ' a label is generated.
                Response.Redirect("ra_ReimpresionEtiquetaEmpaque.aspx?Mensaje=La Etiqueta de empaque no se puede reimprimir.")
            End If
        Else
            Response.Redirect("ra_ReimpresionEtiquetaEmpaque.aspx?Mensaje=Hubo un error al reimprimir la etiqueta de empaque.")
        End If
        ' Reached only when GeneraEtiqueta returns without its own redirect. Sending the browser
        ' to the page without Mensaje brings back an empty entry form and drops the postback.
        Response.Redirect("ra_ReimpresionEtiquetaEmpaque.aspx")
        dts = Nothing

    End Sub
    ''' <summary>
    ''' Adds the signed-in user to the values from the query row and calls the label class once. The
    ''' fixed values Nothing, True, Nothing, 0 and 0 fill the class's remaining parameters.
    ''' </summary>
    Private Sub GeneraEtiqueta(ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _NombreCompania As String, ByVal _IDDocumentoSalida As String, ByVal _EtiquetaMaestra As String, _
             ByVal _IDDestino As String, ByVal _NombreDestino As String, ByVal _EtiquetaEmpaque As String, ByVal _IDTipoSalida As String, ByVal _IDAnden As String, ByVal _CalleNumero As String, _
             ByVal _ColoniaPoblacion As String, ByVal _DelegacionMunicipio As String, ByVal _EstadoFederativo As String, ByVal _CodigoPostal As String, _
             ByVal _PesoTeorico As String, ByVal _PesoBascula As String, ByVal _NumeroEtiqueta As Integer, ByVal _NumeroEtiquetas As Integer, _
    ByVal _NombreTipoSalida As String, ByVal _FechaHora As Date, ByVal _Telefono As String, ByVal _RFC As String, ByVal _NombreBascula As String, _
             ByRef _IDEmbarque As String, _
        ByRef _Observacion As String, _
        ByRef _Nota1 As String, _
        ByRef _Nota2 As String, _
        ByRef _FacturaCliente As String, _
        ByRef _UsuarioSurtio As String)

        ' A new instance per call, whose Err flag is read only after ReimprimeEtiquetaEmpaque
        ' returns.
        Dim EE As New GeneraEtiqueta_Class
        ' The signed-in user is passed on as the one issuing the reprint.
        Dim strIDUsuario As String = User.Identity.Name
        EE.ReimprimeEtiquetaEmpaque(_IDBodega, _IDCompania, _NombreCompania, strIDUsuario, _IDDocumentoSalida, _EtiquetaMaestra, _
                           _IDDestino, _NombreDestino, _EtiquetaEmpaque, _IDTipoSalida, _IDAnden, _CalleNumero, _
                           _ColoniaPoblacion, _DelegacionMunicipio, _EstadoFederativo, _CodigoPostal, _PesoTeorico, _PesoBascula, _NumeroEtiqueta, _NumeroEtiqueta, _NombreTipoSalida, _FechaHora, _Telefono, _RFC, _NombreBascula, Nothing, True, _IDEmbarque, _Observacion, _Nota1, _Nota2, _FacturaCliente, _UsuarioSurtio, Nothing, 0, 0)

        ' Failure shows up through the Err flag rather than an exception. When it is set, the
        ' redirect ends the request, so the caller's plain redirect back to the entry form never
        ' runs.
        If EE.Err Then
            Response.Redirect("ra_ReimpresionEtiquetaEmpaque.aspx?Mensaje=Hubo un error al reimprimir la etiqueta de empaque.")
        End If
    End Sub

    ''' <summary>
    ''' Redirecting without Mensaje brings back the label entry form.
    ''' </summary>
    Protected Sub cmdAceptarMensaje_Click(sender As Object, e As EventArgs) Handles cmdAceptarMensaje.Click
        Response.Redirect("ra_ReimpresionEtiquetaEmpaque.aspx")
    End Sub
End Class
