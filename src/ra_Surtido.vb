' Drives a mobile picking screen for an RF handheld operator: validating the document to pick,
' releasing or cancelling the current task, confirming the dock or destination location,
' optionally routing the goods to a packing location, registering them at the dock and moving on
' to the next task. Workflow values such as IDBodega, IDTarea, IDAnden, TipoDestino,
' IDUbicacionDestino, EtiquetaMaestra and YaSurtio are kept per user through VariablesRF_Class,
' keyed by the login name, and are copied into _DatosSurtir as each step needs them.
' _ActivafrmConfirmacionAnden must run before _ValidaAndenDestino, because it writes the
' TipoDestino and the expected dock or location that the validation compares against. Failures put
' their text in lblErrorMsg on PanelError and switch the screen to frmError, in some cases in the
' caller rather than in the method that failed.
Imports System.Web.UI.MobileControls


Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Each mobile Form is one screen, shown by assigning it to ActiveForm. The matching Panel
    ''' holds that screen's child controls, which the methods reach through FindControl on
    ''' Panel.Content.
    ''' </summary>
    Protected WithEvents PanelConfirmacionAnden As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmacionAnden As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelConfirmaCierreTarea As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaCierreTarea As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSolicitaDocumento As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaUbicacionEmpaque As System.Web.UI.MobileControls.Form
    Protected WithEvents pnlConfirmaUbicacionEmpaque As System.Web.UI.MobileControls.Panel

    ''' <summary>
    ''' Assigned a new instance in _RegistraProductoEnAnden and kept on the page after that call,
    ''' unlike the local ColaTarea_Class objects the other methods create and drop.
    ''' </summary>
    Private _ctColaTarea As ColaTarea_Class

    ''' <summary>
    ''' Doubles every apostrophe so the value can sit inside a quoted SQL literal, for example
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function TextoSQL(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Returns True only when a document was typed and SurteTarea_Class.ValidaDocumento reports no
    ''' Err. On success it stores IDAnden, IDEmbarque and IDDetalleEmbarque with whatever values
    ''' _DatosSurtir holds once that call returns. On failure it only sets the message, so the
    ''' caller has to show frmError.
    ''' </summary>
    Private Function _ValidaDocumento() As Boolean
        'Obtiene la objeto con la descripcion del error
        Dim lblErrorMsg As Label
        Dim txtIDDocumento As TextBox
        Dim VariablesRF1 As VariablesRF_Class
        Dim surteTarea As SurteTarea_Class

        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtIDDocumento = CType(Me.PanelSolicitaDocumento.Content.FindControl("txtIDDocumento"), TextBox)
        VariablesRF1 = New VariablesRF_Class
        surteTarea = New SurteTarea_Class

        _ValidaDocumento = False
        ' VB treats Nothing as an empty string in this comparison, so blank or whitespace-only
        ' input goes to the "No ha indicado el documento" branch.
        If Trim(txtIDDocumento.Text) <> Nothing Then
            ' The warehouse is loaded from the per-user variables before validation because
            ' ValidaDocumento needs it along with the user and document.
            Me._DatosSurtir.IDBodega = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            surteTarea.ValidaDocumento(Me.User.Identity.Name, _
            Me._DatosSurtir.IDBodega, Trim(txtIDDocumento.Text), Me._DatosSurtir.IDAnden, _
            Me._DatosSurtir.IDEmbarque, Me._DatosSurtir.IDDetalleEmbarque)
            If Not surteTarea.Err Then
                _ValidaDocumento = True
                VariablesRF1.Escribe(Me.User.Identity.Name, "IDAnden", Me._DatosSurtir.IDAnden)
                VariablesRF1.Escribe(Me.User.Identity.Name, "IDEmbarque", Me._DatosSurtir.IDEmbarque)
                VariablesRF1.Escribe(Me.User.Identity.Name, "IDDetalleEmbarque", Me._DatosSurtir.IDDetalleEmbarque)

            Else
                lblErrorMsg.Text = surteTarea.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "No ha indicado el documento a surtir"
        End If

    End Function

    ''' <summary>
    ''' Joins, in request order, every parameter key that begins with "_ctl". InStr returning 1
    ''' means the prefix sits at the first character. The loop stops after the key ASP.NET_SessionId
    ''' has been examined or when the keys run out. Example: keys _ctl0, txtA, _ctl3,
    ''' ASP.NET_SessionId, _ctl9 give "_ctl0_ctl3". If no key matches, the result stays Nothing.
    ''' </summary>
    Private Function cadenaDeFlujo() As String

        Dim i As Double
        Dim strKey As String
        i = 0
        cadenaDeFlujo = Nothing
        Do
            strKey = Me.Page.Request.Params.Keys(i)

            If InStr(strKey, "_ctl", CompareMethod.Binary) = 1 Then
                cadenaDeFlujo = cadenaDeFlujo & strKey
            End If
            i = i + 1
        Loop While i < Me.Page.Request.Params.Count And strKey <> "ASP.NET_SessionId"

    End Function

    ''' <summary>
    ''' Cancels the current task through ColaTarea_Class.CancelaTarea. On success it records the
    ''' task as IDTareaAnterior, both stored and in _DatosSurtir, and frees the stored location. It
    ''' returns True only when no Err was reported. On failure it leaves the message in lblErrorMsg
    ''' without switching forms.
    ''' </summary>
    Private Function _CierraTarea() As Boolean

        Dim lblErrorMsg As Label

        lblErrorMsg = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim VariablesRF1 As VariablesRF_Class
        Dim colaTarea As ColaTarea_Class
        Dim ubicacion As Ubicacion_Class

        _CierraTarea = False

        VariablesRF1 = New VariablesRF_Class
        colaTarea = New ColaTarea_Class
        ubicacion = New Ubicacion_Class

        ' Uses the in-memory task when it is already set, and falls back to the stored IDTarea
        ' only when it is unset.
        If Me._DatosSurtir.IDTarea = Nothing Then
            Me._DatosSurtir.IDTarea = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If
        'Cancela la tarea actual
        colaTarea.CancelaTarea(Me._DatosSurtir.IDTarea)

        If Not colaTarea.Err Then
            ' The cancelled task is saved as IDTareaAnterior before the location is freed, so the
            ' record of the previous task exists even if freeing the location does not complete.
            VariablesRF1.Escribe(Me.User.Identity.Name, "IDTareaAnterior", Me._DatosSurtir.IDTarea)
            Me._DatosSurtir.IDTareaAnterior = Me._DatosSurtir.IDTarea
            _CierraTarea = True
            ' The warehouse and location come from the per-user variables, not from _DatosSurtir,
            ' so they reflect what earlier steps stored.
            LiberaUbicacion(VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega"), VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        Else
            lblErrorMsg.Text = colaTarea.ErrorStr

        End If

        VariablesRF1 = Nothing
        colaTarea = Nothing

    End Function
    ''' <summary>
    ''' Only sets the warning text and shows the confirmation screen. Nothing is cancelled here.
    ''' </summary>
    Private Sub _ActivafrmConfirmaCierreTarea()

        Dim lblMensaje As Label
        lblMensaje = CType(Me.PanelConfirmaCierreTarea.Content.FindControl("lblMensaje"), Label)
        lblMensaje.Text = "Al cerrar la tarea lo que falta por surtirse se cancelara. ¿Confirma la cancelación de surtido de la tarea?"
        ActiveForm = frmConfirmaCierreTarea

    End Sub
    ''' <summary>
    ''' Releases the task through _CancelaSurtidoTarea and then picks the next screen. If YaSurtio
    ''' is stored as "SI", goods were already picked and still have to be taken to the dock, so the
    ''' dock confirmation screen follows. Otherwise the RF equipment is freed and the page goes
    ''' back. If the release fails, frmError shows the message that _CancelaSurtidoTarea set.
    ''' </summary>
    Private Sub _CancelaSurtido(ByVal _LiberaUbicacion As String)

        Dim VariablesRF1 As VariablesRF_Class
        Dim colaTarea As ColaTarea_Class

        VariablesRF1 = New VariablesRF_Class
        colaTarea = New ColaTarea_Class

        If _CancelaSurtidoTarea(_LiberaUbicacion) Then

            Me._DatosSurtir.YaSurtio = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "YaSurtio")
            ' The comparison is exact, so any other value, including an empty one, takes the
            ' equipment-release path.
            If Me._DatosSurtir.YaSurtio = "SI" Then
                ' FormaActual is written first so that the per-user state names the dock
                ' confirmation screen as the current one.
                VariablesRF1.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                _ActivafrmConfirmacionAnden()
            Else
                'Libera el equipo RF
                LiberaEquipoRF(Me.User.Identity.Name)
                _goBack()
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF1 = Nothing

    End Sub

    ''' <summary>
    ''' Unlike _CierraTarea, this always reloads IDTarea from the per-user variables, and it calls
    ''' LiberaTarea rather than CancelaTarea. The location is freed only when the argument is
    ''' exactly "SI". Returns True when LiberaTarea reports no Err, whether or not the location was
    ''' freed.
    ''' </summary>
    Private Function _CancelaSurtidoTarea(ByVal _LiberaUbicacion As String) As Boolean

        Dim lblErrorMsg As Label

        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim VariablesRF1 As VariablesRF_Class
        Dim colaTarea As ColaTarea_Class
        Dim ubicacion As Ubicacion_Class

        _CancelaSurtidoTarea = False

        VariablesRF1 = New VariablesRF_Class
        colaTarea = New ColaTarea_Class

        Me._DatosSurtir.IDTarea = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDTarea")

        'Libera la tarea actual
        colaTarea.LiberaTarea(Me._DatosSurtir.IDTarea)

        If Not colaTarea.Err Then
            _CancelaSurtidoTarea = True
            If _LiberaUbicacion = "SI" Then
                LiberaUbicacion(VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega"), VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
            End If
        Else
            lblErrorMsg.Text = colaTarea.ErrorStr

        End If
        VariablesRF1 = Nothing
        colaTarea = Nothing

    End Function

    ''' <summary>
    ''' Reloads task, warehouse and location from the per-user variables into _DatosSurtir, then
    ''' releases the task with 1 as a second argument, which the release in _CancelaSurtidoTarea
    ''' does not pass. It does not free any location. On failure only the message is set.
    ''' </summary>
    Private Function _LiberaTareaParaProcesar() As Boolean

        Dim lblErrorMsg As Label

        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim VariablesRF1 As VariablesRF_Class
        Dim ColaTarea As ColaTarea_Class

        _LiberaTareaParaProcesar = False

        VariablesRF1 = New VariablesRF_Class
        ColaTarea = New ColaTarea_Class

        Me._DatosSurtir.IDTarea = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        Me._DatosSurtir.IDBodega = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Me._DatosSurtir.IDUbicacion = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")

        ColaTarea.LiberaTarea(Me._DatosSurtir.IDTarea, 1)

        If Not ColaTarea.Err Then
            _LiberaTareaParaProcesar = True

        Else
            lblErrorMsg.Text = ColaTarea.ErrorStr
        End If

        ColaTarea = Nothing
        VariablesRF1 = Nothing

    End Function

    ''' <summary>
    ''' Records the picked goods at their destination through UbicaSurtidoEnAnden. Equipment,
    ''' warehouse and master label are read from the per-user variables. IDUbicacionDestino and
    ''' IDAnden are taken from _DatosSurtir as they stand, so whichever one the TipoDestino needs
    ''' must already be loaded, as _ValidaAndenDestino does.
    ''' </summary>
    Private Function _RegistraProductoEnAnden() As Boolean

        Dim lblErrorMsg As Label
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim VariablesRF1 As VariablesRF_Class

        _RegistraProductoEnAnden = False

        VariablesRF1 = New VariablesRF_Class
        Me._ctColaTarea = New ColaTarea_Class

        Me._DatosSurtir.IDEquipo = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDEquipo")
        Me._DatosSurtir.IDBodega = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Me._DatosSurtir.EtiquetaMaestra = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")


        ' The company comes from Session("Cia"), not from the per-user IDCompania that other
        ' methods here read.
        Me._ctColaTarea.UbicaSurtidoEnAnden(Me.User.Identity.Name, _
        Me._DatosSurtir.IDEquipo, Me._DatosSurtir.IDBodega, _
        Me._DatosSurtir.IDUbicacionDestino, Me._DatosSurtir.IDAnden, _
        Me._DatosSurtir.EtiquetaMaestra, Me.Session("Cia"))

        If Not Me._ctColaTarea.Err Then
            _RegistraProductoEnAnden = True
            ' A successful registration resets the per-user picking state for the next task:
            ' YaSurtio becomes "NO" and the set counter becomes "0", and the previous task, master
            ' label and previous location are removed. Callers that still need the master label
            ' must read it before this call, as _UbicaEmpaquePorConfiguracionSurtido does.
            VariablesRF1.Escribe(Me.User.Identity.Name, "YaSurtio", "NO")
            VariablesRF1.Elimina(Me.User.Identity.Name, "IDTareaAnterior")
            VariablesRF1.Elimina(Me.User.Identity.Name, "EtiquetaMaestra")
            VariablesRF1.Escribe(Me.User.Identity.Name, "NumeroConjuntosSurtidos", "0")
            VariablesRF1.Elimina(Me.User.Identity.Name, "IDUbicacionAnterior")
        Else
            lblErrorMsg.Text = Me._ctColaTarea.ErrorStr
        End If

        VariablesRF1 = Nothing

    End Function
    ''' <summary>
    ''' Checks the text in txtAndenConf in three stages: it must be non-blank, numeric, and equal to
    ''' the expected value. When TipoDestino is "Anden" the expected value is the stored IDAnden.
    ''' For any other TipoDestino it is the stored IDUbicacionDestino. Example: TipoDestino "Anden",
    ''' stored IDAnden 12, input " 12 " is trimmed to 12 and passes, while "12a" fails with the
    ''' numeric message. Every error message is worded for the current TipoDestino.
    ''' </summary>
    Private Function _ValidaAndenDestino() As Boolean

        Dim txtAndenConf As TextBox
        Dim lblErrorMsg As Label
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtAndenConf = CType(Me.PanelConfirmacionAnden.Content.FindControl("txtAndenConf"), TextBox)
        Dim VariablesRF1 As VariablesRF_Class
        VariablesRF1 = New VariablesRF_Class
        _ValidaAndenDestino = False

        Me._DatosSurtir.TipoDestino = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "TipoDestino")

        If Trim(txtAndenConf.Text) <> Nothing Then
            If IsNumeric(Trim(txtAndenConf.Text)) Then
                If Me._DatosSurtir.TipoDestino = "Anden" Then
                    'Obtiene el anden que tiene que surtir
                    Me._DatosSurtir.IDAnden = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDAnden")
                    If Me._DatosSurtir.IDAnden = CInt(Trim(txtAndenConf.Text)) Then
                        _ValidaAndenDestino = True
                    Else
                        lblErrorMsg.Text = "El anden confirmado no es el indicado por el sistema"
                    End If
                Else
                    'Obtiene la ubicacion destino que tiene que surtir
                    Me._DatosSurtir.IDUbicacionDestino = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")
                    ' Only the field for the current destination type is loaded here, which is the
                    ' field _RegistraProductoEnAnden later needs for that type.
                    If Me._DatosSurtir.IDUbicacionDestino = CInt(Trim(txtAndenConf.Text)) Then
                        _ValidaAndenDestino = True
                    Else
                        lblErrorMsg.Text = "La ubicación destino confirmada no corresponde a la indicada por el sistema"
                    End If
                End If
            Else
                If Me._DatosSurtir.TipoDestino = "Anden" Then
                    lblErrorMsg.Text = "El anden debe ser un valor numerico"
                Else
                    lblErrorMsg.Text = "La ubicación destino debe ser un valor numerico"
                End If
            End If

        Else
            If Me._DatosSurtir.TipoDestino = "Anden" Then
                lblErrorMsg.Text = "No se ha indicado el anden"
            Else
                lblErrorMsg.Text = "No se ha indicado la ubicacion destino"
            End If
        End If
        VariablesRF1 = Nothing
    End Function
    ''' <summary>
    ''' When visible is True, it changes the heading and fills the value labels from the first
    ''' Ubicacion row that matches the given location and the stored warehouse. If no row matches,
    ''' those labels keep their current text. When visible is False, it changes the heading and
    ''' hides all ten location labels, both the captions and the values.
    ''' </summary>
    Private Sub DibujaUbicacionSugerida(ByVal IDUbicacion As String, ByVal visible As Boolean)

        Dim lblErrorMsg As Label
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        'Declarando labels
        Dim lblSectorEA As Label
        lblSectorEA = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblSectorEA"), Label)
        'Declarando labels
        Dim lblSectorE As Label
        lblSectorE = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblSectorE"), Label)
        'Declarando labels
        Dim lblPasilloEA As Label
        lblPasilloEA = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblPasilloEA"), Label)
        'Declarando labels
        Dim lblPasilloE As Label
        lblPasilloE = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblPasilloE"), Label)
        'Declarando labels
        Dim lblLadoEA As Label
        lblLadoEA = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblLadoEA"), Label)
        'Declarando labels
        Dim lblLadoE As Label
        lblLadoE = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblLadoE"), Label)
        'Declarando labels
        Dim lblXYEA As Label
        lblXYEA = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblXYEA"), Label)
        'Declarando labels
        Dim lblXYE As Label
        lblXYE = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblXYE"), Label)
        'Declarando labels
        Dim lblNombreUbicacionEA As Label
        lblNombreUbicacionEA = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblNombreUbicacionEA"), Label)
        'Declarando labels
        Dim lblNombreUbicacionE As Label
        lblNombreUbicacionE = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblNombreUbicacionE"), Label)
        'Declarando labels
        Dim lblmsgConfAnden As Label
        lblmsgConfAnden = CType(pnlConfirmaUbicacionEmpaque.Content.FindControl("lblmsgConfAnden"), Label)


        Dim oDatos As New DBNew_Class
        Dim oRF As New VariablesRF_Class

        Dim sIDBodega As String = Nothing
        Dim DataSet As DataSet
        Dim sSQL As String = Nothing


        Try

            'MODIFICAR ETIQUETA 
            If visible Then
                'Modifica la etiqueta
                lblmsgConfAnden.Text = "Llevar Surtido a Ubicación Empaque(Sugerida)"

                'Obtiene la bodega
                sIDBodega = oRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                'Contruye la sentencia SQL para obtener la ubicacion del producto del embarque y bodega

                sSQL = "select * from ubicacion where idubicacion = '" & TextoSQL(IDUbicacion) & "' and idbodega = '" & TextoSQL(sIDBodega) & "'"

                'Obtiene la ubicación sugerida
                DataSet = oDatos.ObtienConsulta(sSQL)
                If DataSet.Tables(0).Rows.Count > 0 Then

                    'Muestra los datos
                    lblSectorE.Text = DataSet.Tables(0).Rows(0).Item("IDSector").ToString
                    lblPasilloE.Text = DataSet.Tables(0).Rows(0).Item("IDPasillo").ToString
                    lblLadoE.Text = DataSet.Tables(0).Rows(0).Item("IDLado").ToString
                    ' The position is shown as "PosX,PosY", for example 3 and 7 display as "3,7".
                    lblXYE.Text = DataSet.Tables(0).Rows(0).Item("PosX").ToString & "," & DataSet.Tables(0).Rows(0).Item("PosY").ToString
                    lblNombreUbicacionE.Text = DataSet.Tables(0).Rows(0).Item("NombreUbicacion").ToString

                End If
            Else
                lblmsgConfAnden.Text = "Llevar Surtido a Ubicación Empaque"
                lblSectorEA.Visible = False
                lblSectorE.Visible = False
                lblPasilloEA.Visible = False
                lblPasilloE.Visible = False
                lblLadoEA.Visible = False
                lblLadoE.Visible = False
                lblXYEA.Visible = False
                lblXYE.Visible = False
                lblNombreUbicacionEA.Visible = False
                lblNombreUbicacionE.Visible = False
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles confirmation of the packing location typed in txtIDUbicacionEmpaque. The location
    ''' must exist in the stored warehouse and have IDUsoUbicacion 7. The stored destination is then
    ''' validated, the dock is updated, the goods are registered, the next task is started, and the
    ''' master label's RegistroSurtido rows receive the new current location. Any exception ends on
    ''' frmError with the exception text.
    ''' </summary>
    Private Sub _UbicaEmpaquePorConfiguracionSurtido()

        Dim lblErrorMsg As Label
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim txtIDUbicacionEmpaque As TextBox
        txtIDUbicacionEmpaque = CType(Me.pnlConfirmaUbicacionEmpaque.Content.FindControl("txtIDUbicacionEmpaque"), TextBox)

        Dim txtAndenConf As TextBox
        txtAndenConf = CType(Me.PanelConfirmacionAnden.Content.FindControl("txtAndenConf"), TextBox)

        Dim VariablesRF1 As VariablesRF_Class


        VariablesRF1 = New VariablesRF_Class

        Dim oDatos = New DBNew_Class

        Dim sCadenaSQL As String = Nothing

        Dim EtiquetaMaestra As String

        Dim Rol As Integer
        Dim Cia As Integer
        Dim iBodega As Integer
        Dim sIDAnden As String = Nothing

        Try
            Dim IDEmbarque As String = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
            sIDAnden = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDAnden")
            ' Read into a local now because _RegistraProductoEnAnden deletes the stored
            ' EtiquetaMaestra before the final update needs it.
            EtiquetaMaestra = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
            Rol = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDRol")
            Cia = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            iBodega = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega")

            'Valida que la ubicacion exista
            sCadenaSQL = "Select count(*) From Ubicacion " & "Where IDUbicacion = " & "'" & TextoSQL(txtIDUbicacionEmpaque.Text.Trim()) & "'" & " and " & "IDBodega = " & "'" & iBodega & "'"

            If CInt(oDatos.ObtienePrimerDato(sCadenaSQL)) > 0 Then
                'Valida que la Ubicacion destino sea de empaque
                sCadenaSQL = "Select IDUsoUbicacion From Ubicacion " & "Where IDUbicacion = " & "'" & TextoSQL(txtIDUbicacionEmpaque.Text.Trim()) & "'" & " and " & "IDBodega = " & "'" & iBodega & "'"

                ' Only a location whose IDUsoUbicacion equals 7 continues. Any other value
                ' produces the "no es de Empaque" message.
                If CInt(oDatos.ObtienePrimerDato(sCadenaSQL)) = 7 Then
                    ' _ValidaAndenDestino reads txtAndenConf rather than a parameter. So the
                    ' stored dock, or the stored destination location when TipoDestino is not
                    ' "Anden", is written into that text box, and validation then runs against
                    ' the system value instead of operator input.
                    txtAndenConf.Text = sIDAnden
                    If VariablesRF1.ObtieneValor(Me.User.Identity.Name, "TipoDestino") <> "Anden" Then
                        txtAndenConf.Text = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")
                    End If
                    ' An empty stored value stops the flow here with its own message, before any
                    ' validation or update.
                    If txtAndenConf.Text <> Nothing Then

                        'Valida el anden destino
                        If _ValidaAndenDestino() Then
                            'Actualiza el estado del anden en la tabla de Anden
                            Me.ActualizaAnden()
                            'Registra el movimiento de surtido y estatus del registro surtido
                            If _RegistraProductoEnAnden() Then
                                'Surte la siguiente tarea
                                Me._SurteOtraTarea()
                                'Actualiza la ubicación actual en registrosurtido.
                                If EtiquetaMaestra <> Nothing Then

                                    ' Runs after _SurteOtraTarea, so it still executes after the
                                    ' next task's screen has been chosen. The update sets
                                    ' IDUbicacionActual on every RegistroSurtido row for this
                                    ' master label, warehouse and company. Those are the values
                                    ' _SugiereUbicacionEmpaque later reads to propose a packing
                                    ' location for the same product and shipment.
                                    Me.ListaDeSurtido(EtiquetaMaestra)
                                    sCadenaSQL = "Update RegistroSurtido Set IDUbicacionActual = " & "'" & TextoSQL(txtIDUbicacionEmpaque.Text.Trim()) & "'" & vbCrLf
                                    sCadenaSQL = sCadenaSQL & "Where IDBodega = " & "'" & iBodega & "'" & " and " & "IDCompania = " & "'" & Cia & "'" & vbCrLf
                                    sCadenaSQL = sCadenaSQL & "and EtiquetaMaestra = " & "'" & TextoSQL(EtiquetaMaestra) & "'" & vbCrLf
                                    oDatos.EjecutaQuery(sCadenaSQL) 'Registra la ubicacion actual del producto en la tabla de RegistroSurtido
                                End If
                            Else
                                ActiveForm = frmError
                            End If
                        Else
                            ActiveForm = frmError
                        End If

                    Else
                        lblErrorMsg.Text = "No se puede obtener IDAnden."
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "La Ubicación " & txtIDUbicacionEmpaque.Text.Trim() & " no es de Empaque."
                    ActiveForm = frmError
                End If

            Else
                lblErrorMsg.Text = "La Ubicación " & txtIDUbicacionEmpaque.Text.Trim() & " no existe."
                ActiveForm = frmError
            End If

        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when at least one exit document picked for the stored shipment belongs to a
    ''' ConfiguracionSurtido whose UbicaEmpaque is "SI". The configuration is matched through the
    ''' document's warehouse, company and IDTipoSalida. It returns False when the shipment has no
    ''' documents, when none of them is configured "SI", or when any exception occurs. Example:
    ''' documents A then B, where A gives "NO" and B gives "SI", returns True after two lookups.
    ''' </summary>
    Private Function ValidaConfiguracionSurtidoEntregaAndenEmpaque() As Boolean

        Dim oDatos As New DBNew_Class
        Dim oRF As New VariablesRF_Class
        Dim sSQL As String = Nothing


        Dim lblErrorMsg As Label
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim Rol As Integer
        Dim Cia As Integer
        Dim iBodega As Integer

        Try

            ValidaConfiguracionSurtidoEntregaAndenEmpaque = False

            Dim IDEmbarque As String = oRF.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
            Dim IDAnden As String = oRF.ObtieneValor(Me.User.Identity.Name, "IDAnden")
            Rol = oRF.ObtieneValor(Me.User.Identity.Name, "IDRol")
            Cia = oRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            iBodega = oRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")

            sSQL = "Select Distinct IDDocumentoSalida From RegistroSurtido Where IDCompania = '" & Cia & "'" & vbCrLf
            sSQL = sSQL & "and IDBodega = '" & iBodega & "' and IDEmbarque = '" & TextoSQL(IDEmbarque) & "'" & vbCrLf

            Dim DataSetDocto As DataSet
            DataSetDocto = oDatos.ObtienConsulta(sSQL)

            ' Stops at the first document configured "SI", so any later documents are not queried.
            For Each drDocto As DataRow In DataSetDocto.Tables(0).Rows

                sSQL = "Select cs.UbicaEmpaque From ConfiguracionSurtido cs" & vbCrLf
                sSQL = sSQL & "Inner Join DocumentoSalida ds on cs.IDBodega = ds.IDBodega " & vbCrLf
                sSQL = sSQL & "and cs.IDCompania = ds.IDCompania and cs.IDTipoSalida = ds.IDTipoSalida" & vbCrLf
                sSQL = sSQL & "Where ds.IDDocumentoSalida = '" & TextoSQL(drDocto("IDDocumentoSalida").ToString) & "'" & vbCrLf

                If oDatos.ObtienePrimerDato(sSQL) = "SI" Then
                    ValidaConfiguracionSurtidoEntregaAndenEmpaque = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            ValidaConfiguracionSurtidoEntregaAndenEmpaque = False
        End Try

    End Function
    ''' <summary>
    ''' Prepares the destination step for the current task and chooses its screen. The bodega
    ''' configuration decides what is stored as the expected target for _ValidaAndenDestino. The
    ''' dock number is shown either way. If the shipment's documents call for packing, it suggests a
    ''' packing location and shows frmConfirmaUbicacionEmpaque. Otherwise it shows
    ''' frmConfirmacionAnden. If the task detail cannot be loaded, it shows frmError.
    ''' </summary>
    Private Sub _ActivafrmConfirmacionAnden()

        'objeto Label del mensajes de error
        Dim lblErrorMsg As Label
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim VariablesRF1 As VariablesRF_Class
        Dim DetalleTareaSurtido As DetalleTareaSurtido_Class
        Dim lblAndenUbicacion As Label
        Dim lblAndenDesc As Label
        Dim txtAndenConf As TextBox
        Dim lblmsgConfAnden As Label
        Dim lblAndenUbicacionConf As Label
        Dim Ubicacion As Ubicacion_Class
        Dim ConfigBodega As ConfiguracionBodega_Class

        lblAndenUbicacion = CType(Me.PanelConfirmacionAnden.Content.FindControl("lblAndenUbicacion"), Label)
        lblAndenDesc = CType(Me.PanelConfirmacionAnden.Content.FindControl("lblAndenDesc"), Label)
        txtAndenConf = CType(Me.PanelConfirmacionAnden.Content.FindControl("txtAndenConf"), TextBox)
        lblmsgConfAnden = CType(Me.PanelConfirmacionAnden.Content.FindControl("lblmsgConfAnden"), Label)
        lblAndenUbicacionConf = CType(Me.PanelConfirmacionAnden.Content.FindControl("lblAndenUbicacionConf"), Label)

        VariablesRF1 = New VariablesRF_Class
        DetalleTareaSurtido = New DetalleTareaSurtido_Class
        Ubicacion = New Ubicacion_Class
        ConfigBodega = New ConfiguracionBodega_Class


        ConfigBodega.IDBodega = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        ConfigBodega.SeleccionaProceso()

        Me._LimpiaControles("frmConfirmacionAnden")

        ' Task and master label fall back to the stored values only when the in-memory ones are
        ' unset, so values already loaded in this request take precedence.
        If Me._DatosSurtir.IDTarea = Nothing Then
            Me._DatosSurtir.IDTarea = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If
        If Me._DatosSurtir.EtiquetaMaestra = Nothing Then
            Me._DatosSurtir.EtiquetaMaestra = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        End If
        'Muestra la etiqueta maestra 
        lblmsgConfAnden.Text = "Agrupe el producto surtido con la etiqueta maestra " & Me._DatosSurtir.EtiquetaMaestra
        lblmsgConfAnden.Text &= " para llevarlo o separarlo para el anden. "
        'Obtiene el anden
        DetalleTareaSurtido.IDTarea = Me._DatosSurtir.IDTarea
        DetalleTareaSurtido.SeleccionaProceso()
        If Not DetalleTareaSurtido.Err Then

            ' An empty or "NO" ConfirmaEnAndenConUbicacion makes the operator confirm the dock
            ' number (TipoDestino "Anden"). Any other value makes them confirm the dock's location
            ' id (TipoDestino "Ubicacion"), and stores IDUbicacionDestino in place of IDAnden.
            If ConfigBodega.ConfirmaEnAndenConUbicacion = Nothing Or ConfigBodega.ConfirmaEnAndenConUbicacion = "NO" Then
                lblAndenUbicacion.Text = "Anden: "
                VariablesRF1.Escribe(Me.User.Identity.Name, "IDAnden", DetalleTareaSurtido.IDAnden.ToString)
                VariablesRF1.Escribe(Me.User.Identity.Name, "TipoDestino", "Anden")
                lblAndenDesc.Text = DetalleTareaSurtido.IDAnden.ToString
                lblAndenUbicacionConf.Text = "Anden:"


            Else
                lblAndenUbicacion.Text = "Anden: "
                lblAndenDesc.Text = DetalleTareaSurtido.IDAnden.ToString
                lblAndenUbicacionConf.Text = "Ubicacion anden:"

                VariablesRF1.Escribe(Me.User.Identity.Name, "IDUbicacionDestino", DetalleTareaSurtido.IDUbicacionDestino.ToString)
                VariablesRF1.Escribe(Me.User.Identity.Name, "TipoDestino", "Ubicacion")
            End If


            ' The TipoDestino and target are stored before this branch, so the packing path can
            ' also validate the destination later.
            If Not ValidaConfiguracionSurtidoEntregaAndenEmpaque() Then
                ActiveForm = frmConfirmacionAnden
            Else
                _SugiereUbicacionEmpaque()
                ActiveForm = frmConfirmaUbicacionEmpaque
            End If

        Else
            lblErrorMsg.Text = DetalleTareaSurtido.ErrorStr
            ActiveForm = frmError
        End If

        VariablesRF1 = Nothing
        DetalleTareaSurtido = Nothing
        ConfigBodega = Nothing

    End Sub
    ''' <summary>
    ''' Suggests a packing location only under these conditions: ConfiguracionEquipo has exactly one
    ''' row for the stored equipment, that row's IDTipoMovimiento is 1, and this user has a
    ''' RegistroSurtido row in state 1 for the shipment. The suggestion is the current location of
    ''' any row for the same product and shipment in state 2 or higher that already has one. If no
    ''' such location exists, or the equipment checks fail, the location labels are hidden. If the
    ''' user has no state-1 product, the labels are left untouched.
    ''' </summary>
    Private Sub _SugiereUbicacionEmpaque()

        'Panel Error
        Dim lblErrorMsg As Label
        Dim pnlConfirmaUbicacionEmpaque As System.Web.UI.WebControls.Panel
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        ' Me. is needed here because the local variable of the same name hides the page field
        ' inside this method.
        pnlConfirmaUbicacionEmpaque = CType(Me.pnlConfirmaUbicacionEmpaque.Content.FindControl("pnlConfirmaUbicacionEmpaque"), System.Web.UI.WebControls.Panel)

        Dim VariablesRF1 As VariablesRF_Class

        VariablesRF1 = New VariablesRF_Class

        Dim oDatos = New DBNew_Class
        Dim sCadenaSQL As String = Nothing

        Dim IDEmbarque As String = Nothing

        Dim TipoMovimiento As Integer
        Dim Equipo As Integer
        Dim Cia As Integer
        Dim iBodega As Integer
        Dim sIDProducto As String = Nothing
        Dim sIDUbicacionActual As String = Nothing

        Try

            IDEmbarque = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
            TipoMovimiento = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDTipoMovimiento")
            Equipo = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDEquipo")
            Cia = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            iBodega = VariablesRF1.ObtieneValor(Me.User.Identity.Name, "IDBodega")


            ' A count of exactly 1 is required, so both a missing row and duplicate rows for the
            ' equipment lead to the hidden layout.
            sCadenaSQL = "select count(*) from ConfiguracionEquipo where IDEquipo = " & Equipo

            If CInt(oDatos.ObtienePrimerDato(sCadenaSQL)) = 1 Then
                sCadenaSQL = "select IDTipoMovimiento from ConfiguracionEquipo where IDEquipo = " & Equipo
                If CInt(oDatos.ObtienePrimerDato(sCadenaSQL)) = 1 Then
                    sCadenaSQL = "Select Top 1 IDProducto from registrosurtido" & vbCrLf
                    sCadenaSQL &= "where idcompania = " & Cia & vbCrLf
                    sCadenaSQL &= "and idbodega = " & iBodega & vbCrLf
                    sCadenaSQL &= "and idusuario = '" & TextoSQL(Me.User.Identity.Name) & "'" & vbCrLf
                    sCadenaSQL &= "and idembarque = '" & TextoSQL(IDEmbarque) & "'" & vbCrLf
                    sCadenaSQL &= "and idestadoregistrosurtido = 1"
                    sIDProducto = oDatos.ObtienePrimerDato(sCadenaSQL)
                    ' The product is the first state-1 row this user has in the shipment. Later
                    ' steps look for an earlier placement of that same product by any user.
                    If sIDProducto <> Nothing Then

                        sCadenaSQL = "Select Top 1 count(*) from registrosurtido" & vbCrLf
                        sCadenaSQL &= "where idcompania = " & Cia & vbCrLf
                        sCadenaSQL &= "and idbodega = " & iBodega & vbCrLf
                        sCadenaSQL &= "and idembarque = '" & TextoSQL(IDEmbarque) & "'" & vbCrLf
                        sCadenaSQL &= "and idestadoregistrosurtido >= 2"
                        sCadenaSQL &= "and idproducto = '" & TextoSQL(sIDProducto) & "'" & vbCrLf
                        sCadenaSQL &= "and idubicacionactual is not null" & vbCrLf
                        If CInt(oDatos.ObtienePrimerDato(sCadenaSQL)) > 0 Then


                            ' The found location is also stored per user as IDUbicacionActual
                            ' before it is drawn.
                            sCadenaSQL = "Select Top 1 idubicacionactual from registrosurtido" & vbCrLf
                            sCadenaSQL &= "where idcompania = " & Cia & vbCrLf
                            sCadenaSQL &= "and idbodega = " & iBodega & vbCrLf
                            sCadenaSQL &= "and idembarque = '" & TextoSQL(IDEmbarque) & "'" & vbCrLf
                            sCadenaSQL &= "and idestadoregistrosurtido >= 2"
                            sCadenaSQL &= "and idproducto = '" & TextoSQL(sIDProducto) & "'" & vbCrLf
                            sCadenaSQL &= "and IDUbicacionActual is not null"

                            sIDUbicacionActual = oDatos.ObtienePrimerDato(sCadenaSQL)
                            VariablesRF1.Escribe(Me.User.Identity.Name, "IDUbicacionActual", sIDUbicacionActual)
                            DibujaUbicacionSugerida(sIDUbicacionActual, True)

                        Else
                            DibujaUbicacionSugerida(Nothing, False)
                        End If
                    End If

                Else
                    DibujaUbicacionSugerida(Nothing, False)
                End If
            Else
                DibujaUbicacionSugerida(Nothing, False)
            End If
        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        End Try
    End Sub
    ''' <summary>
    ''' Starts the next task when _ObtieneTareaSurtir finds one. Otherwise it stores FormaActual as
    ''' "NoHayTareas" and shows frmError without setting a new message.
    ''' </summary>
    Private Sub _SurteOtraTarea()

        Dim VariablesRF1 As VariablesRF_Class
        VariablesRF1 = New VariablesRF_Class

        'Busca la siguiente tarea para surtir
        If _ObtieneTareaSurtir() Then
            'Surte la tarea
            _SurteTarea()
        Else
            VariablesRF1.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayTareas")
            ActiveForm = frmError
        End If

    End Sub
End Class
