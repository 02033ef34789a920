' Runs a handheld, multi-form workflow that assigns pallets (conjuntos) to warehouse locations and
' then confirms each placement. The forms are pallet selection, location display, location
' confirmation, a detail list, an error screen and a no-access screen. All workflow state lives in
' per-user variables read and written through VariablesRF_Class, keyed by user name, rather than
' in the page, so a refresh or a later visit resumes where the user stopped. The variable
' FormaActual names the form that should be active: each button handler checks it first through
' controlDePantallas, and errorResume and _ActivaPantalla restore it. Pending pallets and their
' location fields are kept as parallel comma lists, newest first and ending in a comma, and the
' head of each list is removed as its location is confirmed.
Option Explicit On
Imports System.Web.UI.MobileControls
Public Class ra_Arrastre
	Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms. "

	'El Diseñador de Web Forms requiere esta llamada.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	End Sub
	'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
	'Puede modificarse utilizando el Diseñador de Web Forms.  
	'No lo modifique con el editor de código.
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
		'No la modifique con el editor de código.
		InitializeComponent()
	End Sub

#End Region
	''' <summary>
	''' Gathers the names of request parameters whose name starts with "_ctl" and joins them with no
	''' separator, so "_ctl0:a" and "_ctl1:b" give "_ctl0:a_ctl1:b". The result is Nothing when no
	''' key matches.
	''' </summary>
	Private Function cadenaDeFlujo() As String
		Dim i As Double = 0
		Dim key As String = Nothing
		Dim llaves As String = Nothing
		Do
			key = Me.Page.Request.Params.Keys(i)
			' InStr is 1-based, so a result of 1 means the key begins with the prefix; the prefix
			' found further inside the key does not count.
			If InStr(key, "_ctl") = 1 Then
				llaves = llaves & key
			End If
			i = i + 1
		Loop Until i >= Me.Page.Request.Params.Count() Or key = "ASP.NET_SessionId"
		Return llaves
	End Function
	''' <summary>
	''' Requires the user to have exactly one warehouse and stores its IDBodega in the user's
	''' variables. It then syncs company and role between the session and the stored variables,
	''' returning False with a message on lblErrorMsg when anything fails.
	''' </summary>
	Private Overloads Function _usuarioBodega() As Boolean
		'Valida si el usuario que entra al sisteam tiene 1 solo bodega, y si es la unica manda llamar el proceso para que se pueda manipular
		Dim erroMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
		Dim IDUsuario As String = Me.User.Identity.Name()
		Dim IDBodega As Int64 = 0
		Dim regreso As Boolean = True
		Dim ubiBodega As New UsuarioBodegaCompania_Class
		Dim dataSet As DataSet
		Dim data As New VariablesRF_Class
		erroMsg.Text = Nothing
		ubiBodega.IDUsuario = IDUsuario
		' Any error from the warehouse query skips every other step and reports the query's own
		' ErrorStr.
		dataSet = ubiBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
		If Not ubiBodega.Err Then
			' Any row count other than one, including zero, takes the else branch with the "more
			' than one warehouse" message.
			If dataSet.Tables(0).Rows().Count = 1 Then
				IDBodega = CType(dataSet.Tables(0).Rows(0).Item("IDBodega"), Int64)
				data.Escribe(Me.User.Identity.Name, "IDBodega", IDBodega.ToString)
				' When the session has no company, it is loaded from the stored IDCia; otherwise
				' the session value is written back so the store matches the session. The role
				' block below follows the same pattern.
				If Me.Session("Cia") = Nothing Then
					data.SeleccionaProceso(Me.User.Identity.Name, "IDCia")
					If Not data.Err Then
						Me.Session("Cia") = CType(data.Valor, Int64)
					Else
						regreso = False
					End If
				Else
					data.Escribe(Me.User.Identity.Name, "IDCia", Me.Session("Cia").ToString)
				End If
				If Me.Session("Rol") = Nothing Then
					data.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
					If Not data.Err Then
						Me.Session("Rol") = CType(data.Valor, Int64)
					Else
						regreso = False
					End If
				Else
					data.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
				End If
				' FormaActual is set to "Menu" on every failure path so that accepting the error
				' screen sends the user back through goBack.
				If Not regreso Then
					erroMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
					data.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
				End If
			Else
				regreso = False
				erroMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
				data.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
			End If
		Else
			regreso = False
			erroMsg.Text = ubiBodega.ErrorStr
			data.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
		End If

		' The guard is needed because the dataset can still be Nothing on the query-error path.
		If dataSet IsNot Nothing Then
			dataSet.Dispose()
			dataSet = Nothing
		End If
		Return (regreso)

	End Function
	''' <summary>
	''' Activates the form recorded in FormaActual; it is used after the error screen and after
	''' restoring state on first load.
	''' </summary>
	Private Sub errorResume()
		Dim data As New VariablesRF_Class
		data.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
		Dim link As String = data.Valor
		Select Case link
			Case "frmSeleccionPallet"
				Me.ActiveForm = Me.frmSeleccionPallet
			Case "frmUbicacion"
				Me.ActiveForm = Me.frmUbicacion
			Case "frmUbicacionConfirmacion"
				Me.ActiveForm = Me.frmUbicacionConfirmacion
			' "Menu" marks a failed or finished process, so the user's variables are released and
			' the page leaves.
			Case "Menu"
				goBack()
			' Any other value, including "frmDetallePallets", leaves the active form unchanged.
			Case Else
				'Do nothing, es un refresh solamente
		End Select
	End Sub
	''' <summary>
	''' Returns to the sub-menu recorded for this user and first deletes all of the user's workflow
	''' variables.
	''' </summary>
	Private Sub goBack()
		'Libera el menu y las variables del menu
		Dim variableValor As String
		Dim dataVariables As New VariablesRF_Class With {.IDUsuario = Me.User.Identity.Name}
		' FormaSubMenu must be read before Elimina runs, because deleting by user also removes
		' this value.
		variableValor = dataVariables.ObtieneValor(Me.User.Identity.Name, "FormaSubMenu")
		dataVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
		' When no sub-menu was recorded, the default TareaAutomatica sub-menu is used.
		If variableValor = Nothing Then
			RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
		Else
			RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=" & variableValor)
		End If

	End Sub
	''' <summary>
	''' Clears the pending-pallet lists, the confirmed-pallet list (PalletSaved) and the matching
	''' inputs and labels. FormaActual is left for the caller to set.
	''' </summary>
	Private Sub resetPallet()
		Dim txtIDConjunto As TextBox = CType(Me.PanelSeleccionPallet.Content.FindControl("txtIDConjunto"), TextBox)
		Dim txtLocalidadConfirma As TextBox = CType(Me.PanelUbicacionConfirmacion.Content.FindControl("txtLocalidadConfirma"), TextBox)
		Dim lblSector As Label = CType(Me.PanelUbicacion.Content.FindControl("lblSector"), Label)
		Dim lblPasillo As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPasillo"), Label)
		Dim lblLado As Label = CType(Me.PanelUbicacion.Content.FindControl("lblLado"), Label)
		Dim lblXY As Label = CType(Me.PanelUbicacion.Content.FindControl("lblXY"), Label)
		Dim lblNombreUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
		Dim data As New VariablesRF_Class
		data.Elimina(Me.User.Identity.Name, "PalletSaved")
		data.Elimina(Me.User.Identity.Name, "IDPallet")
		data.Elimina(Me.User.Identity.Name, "IDUbicacion")
		data.Elimina(Me.User.Identity.Name, "IDSector")
		data.Elimina(Me.User.Identity.Name, "IDPasillo")
		data.Elimina(Me.User.Identity.Name, "IDLado")
		data.Elimina(Me.User.Identity.Name, "IDPosX")
		data.Elimina(Me.User.Identity.Name, "IDPosY")
		data.Elimina(Me.User.Identity.Name, "NombreUbicacion")
		txtIDConjunto.Text = Nothing
		txtLocalidadConfirma.Text = Nothing
		lblSector.Text = Nothing
		lblPasillo.Text = Nothing
		lblLado.Text = Nothing
		lblXY.Text = Nothing
		lblNombreUbicacion.Text = Nothing
	End Sub

#Region "Eventos Producidos"
	'Validaciones
	Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
		' Returns True only when _pantalla equals the stored FormaActual.
		Dim regreso As Boolean
		Dim dataVariables As New VariablesRF_Class
		Dim controlPantallas As String
		Dim erroMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
		dataVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
		controlPantallas = dataVariables.Valor
		' A mismatch means the browser or radio showed a stale form. The stored form's labels are
		' refilled so that the error screen's Aceptar (errorResume) lands on a correctly filled
		' form.
		If _pantalla <> controlPantallas Then
			erroMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
			_ActivaPantalla(controlPantallas)
			regreso = False
		Else
			regreso = True
		End If
		Return regreso
	End Function
	''' <summary>
	''' Checks module permission for the user and the session role, records the outcome as
	''' PermisoModulo "SI" or "NO", and returns it. The longer message is added only when
	''' InicioProceso is False.
	''' </summary>
	Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
		Dim seguridad As New Seguridad_Class
		Dim errMsg As Label = CType(Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
		Dim data As New VariablesRF_Class
		Dim permisoModulo As Boolean = False
		' The numeric arguments are passed through to Seguridad_Class.Valida unchanged.
		If Not seguridad.Valida(Me.User.Identity.Name, CType(Me.Session("Rol"), Int32), 1, 8, 10, 5) Then 'Registros
			errMsg.Text = "No se tiene permiso para accesar a este modulo. "
			If Not InicioProceso Then
				errMsg.Text += " Verifique los permisos con el administrador del sistema para el rol "
				errMsg.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
				errMsg.Text += " porque se quedo el proceso del modulo sin terminar"
			End If
			data.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
		Else
			data.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
			permisoModulo = True
		End If
		data = Nothing
		Return permisoModulo
	End Function
#End Region

#Region "Métodos"

	' Botón Agrega un nuevo pallet a la secuencia de ubicación de estibas
	Public Sub cmdAgregarPallet_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim dataVariables As New VariablesRF_Class
		Dim Ubica As New Ubica_Class
		Dim vpallets As String = ""
		Dim vubicacion As String = ""
		Dim vsector As String = ""
		Dim vpasillo As String = ""
		Dim vlado As String = ""
		Dim vposx As String = ""
		Dim vposy As String = ""
		Dim vnombreubicacion As String = ""
		Dim txtIDConjunto As TextBox = CType(Me.PanelSeleccionPallet.Content.FindControl("txtIDConjunto"), TextBox)
		Dim lblPalletUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPalletUbicacion"), Label)
		Dim lblSector As Label = CType(Me.PanelUbicacion.Content.FindControl("lblSector"), Label)
		Dim lblPasillo As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPasillo"), Label)
		Dim lblLado As Label = CType(Me.PanelUbicacion.Content.FindControl("lblLado"), Label)
		Dim lblXY As Label = CType(Me.PanelUbicacion.Content.FindControl("lblXY"), Label)
		Dim lblNombreUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
		Dim erroMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
		Dim IDRol As Int64
		' Controla las pantallas - Evita el boton de regresar del radio
		If controlDePantallas("frmSeleccionPallet") Then
			' Obtiene datos del rol del usuario
			dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
			' The stored role is passed to AsignaUbicacion below.
			IDRol = dataVariables.Valor
			'Primer validacion : que no se ya haya sido ubicada
			Ubica.ConsultaConjuntoParaUbica(txtIDConjunto.Text)
			If Not Ubica.Err Then
				' The pallet is reserved and assigned to this user and role only when the lookup
				' returned location 0. With a nonzero location it goes straight on to the
				' duplicate check.
				If Ubica.IDUbicacion = 0 Then
					'La estiba a ubicar no lo han ubicado, se aparta
					Ubica.ApartaConjuntoParaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
					If Not Ubica.Err Then
						' Asigna la estiba a un operador(es) - Solo se alcanza si el conjunto existe y no esta apartada la estiba
						Ubica.AsignaUbicacion(txtIDConjunto.Text, Me.User.Identity.Name, IDRol)
					End If
				End If
			End If
			' Obtiene la lista de pallets sin ubicar
			vpallets = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPallet") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPallet"))
			' Ubica.Err here reflects whichever of lookup, reservation or assignment ran last.
			If Not Ubica.Err Then
				'Segunda validacion : que no se repita con la lista del usuario
				If Not ("," & vpallets).Contains("," & txtIDConjunto.Text & ",") Then
					' Obtiene la lista sin ubicar
					dataVariables.Escribe(Me.User.Identity.Name, "IDPallet", txtIDConjunto.Text + "," + vpallets)
					vubicacion = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
					vsector = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDSector") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDSector"))
					vpasillo = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPasillo") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPasillo"))
					vlado = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDLado") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDLado"))
					vposx = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosX") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosX"))
					vposy = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosY") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosY"))
					vnombreubicacion = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion"))
					'Mete el IDLocalidad para confirmar y lo manda a Ubicar
					Dim Confirma As New ConfirmaUbica_Class
					' Reserves the pallet for the confirmation step; the location lists are
					' updated only if this succeeds.
					Confirma.ApartaConjuntoParaConfirmaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
					' Comprobamos si no existen errores al insertar en la tabla temporal
					If Not Confirma.Err Then
						'Actualiza valores con el nuevo elemento
						dataVariables.Escribe(Me.User.Identity.Name, "IDUbicacion", Ubica.IDUbicacion.ToString + "," + vubicacion)
						dataVariables.Escribe(Me.User.Identity.Name, "IDSector", Ubica.IDSector & "," & vsector)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPasillo", Ubica.IDPasillo & "," & vpasillo)
						dataVariables.Escribe(Me.User.Identity.Name, "IDLado", Ubica.IDLado & "," & vlado)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPosX", Ubica.PosX & "," & vposx)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPosY", Ubica.PosY & "," & vposy)
						' An empty name is stored as "-", and commas inside the name are turned
						' into "-" so the name cannot split the comma list.
						dataVariables.Escribe(Me.User.Identity.Name, "NombreUbicacion", IIf(Ubica.NombreUbicacion = Nothing, "-", Ubica.NombreUbicacion).Replace(",", "-") & "," & vnombreubicacion)
						txtIDConjunto.Text = Nothing
						dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
						Me.ActiveForm = Me.frmSeleccionPallet
					Else
						' Te manda el error si es que truena
						' Libera la nunbicacion temporal
						Dim UbicaRegreso As New ConfirmaUbica_Class
						' Releases the confirmation reservation and shows the error. Accepting the
						' error returns to the selection form.
						UbicaRegreso.RechazaConjuntoParaConfirmaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
						dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
						erroMsg.Text = Confirma.ErrorStr
						Me.ActiveForm = Me.frmError
					End If

				Else
					' A pallet already in the user's list is silently ignored and the input is
					' cleared.
					txtIDConjunto.Text = Nothing
					dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
					Me.ActiveForm = Me.frmSeleccionPallet
				End If

			Else
				' Releases the reservation made for this pallet and clears the whole pending batch
				' before showing the lookup error.
				Dim UbicaRegreso As New Ubica_Class
				UbicaRegreso.RechazaConjuntoParaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
				resetPallet()
				dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
				erroMsg.Text = Ubica.ErrorStr
				Me.ActiveForm = Me.frmError
			End If
		Else
			Me.ActiveForm = Me.frmError
		End If
		dataVariables = Nothing
		Ubica = Nothing
	End Sub

	' Boton Aceptar ir a UbicarPallet - Activa la primera localidad
	Public Sub cmdAceptaInicio_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim dataVariables As New VariablesRF_Class
		Dim Ubica As New Ubica_Class
		Dim vpallets As String = ""
		Dim vubicacion As String = ""
		Dim vsector As String = ""
		Dim vpasillo As String = ""
		Dim vlado As String = ""
		Dim vposx As String = ""
		Dim vposy As String = ""
		Dim vnombreubicacion As String = ""
		Dim txtIDConjunto As TextBox = CType(Me.PanelSeleccionPallet.Content.FindControl("txtIDConjunto"), TextBox)
		Dim lblPalletUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPalletUbicacion"), Label)
		Dim lblSector As Label = CType(Me.PanelUbicacion.Content.FindControl("lblSector"), Label)
		Dim lblPasillo As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPasillo"), Label)
		Dim lblLado As Label = CType(Me.PanelUbicacion.Content.FindControl("lblLado"), Label)
		Dim lblXY As Label = CType(Me.PanelUbicacion.Content.FindControl("lblXY"), Label)
		Dim lblNombreUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
		Dim erroMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
		Dim IDRol As Int64
		' Controla las pantallas - Evita el boton de regresar del radio
		If controlDePantallas("frmSeleccionPallet") Then
			' Obtiene datos del rol del usuario
			dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
			IDRol = dataVariables.Valor
			'Primer validacion : que no se ya haya sido ubicada
			Ubica.ConsultaConjuntoParaUbica(txtIDConjunto.Text)
			If Not Ubica.Err Then
				If Ubica.IDUbicacion = 0 Then
					'La estiba a ubicar no lo han ubicado, se aparta
					Ubica.ApartaConjuntoParaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
					If Not Ubica.Err Then
						' Asigna la estiba a un operador(es) - Solo se alcanza si el conjunto existe y no esta apartada la estiba
						Ubica.AsignaUbicacion(txtIDConjunto.Text, Me.User.Identity.Name, IDRol)
					End If
				End If
			End If
			' Unlike cmdAgregarPallet_Click, the stored lists are read only after the error check.
			If Not Ubica.Err Then
				' Obtiene la lista de pallets sin ubicar
				vpallets = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPallet") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPallet"))
				vubicacion = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
				vsector = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDSector") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDSector"))
				vpasillo = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPasillo") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPasillo"))
				vlado = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDLado") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDLado"))
				vposx = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosX") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosX"))
				vposy = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosY") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosY"))
				vnombreubicacion = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion"))

				'Segunda validacion : que no se repita con la lista del usuario
				If Not ("," & vpallets).Contains("," & txtIDConjunto.Text & ",") Then
					' Obtiene la lista sin ubicar
					dataVariables.Escribe(Me.User.Identity.Name, "IDPallet", txtIDConjunto.Text + "," + vpallets)
					'Mete el IDLocalidad para confirmar y lo manda a Ubicar
					Dim Confirma As New ConfirmaUbica_Class
					Confirma.ApartaConjuntoParaConfirmaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
					' Comprobamos si no existen errores al insertar en la tabla temporal
					If Not Confirma.Err Then
						'Actualiza valores con el nuevo elemento
						dataVariables.Escribe(Me.User.Identity.Name, "IDUbicacion", Ubica.IDUbicacion.ToString + "," + vubicacion)
						dataVariables.Escribe(Me.User.Identity.Name, "IDSector", Ubica.IDSector & "," & vsector)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPasillo", Ubica.IDPasillo & "," & vpasillo)
						dataVariables.Escribe(Me.User.Identity.Name, "IDLado", Ubica.IDLado & "," & vlado)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPosX", Ubica.PosX & "," & vposx)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPosY", Ubica.PosY & "," & vposy)
						dataVariables.Escribe(Me.User.Identity.Name, "NombreUbicacion", IIf(Ubica.NombreUbicacion = Nothing, "-", Ubica.NombreUbicacion).Replace(",", "-") & "," & vnombreubicacion)

						' The newly added pallet is now element 0 of every list, so its own fields
						' are shown directly from Ubica.
						lblPalletUbicacion.Text = txtIDConjunto.Text
						lblSector.Text = Ubica.IDSector
						lblPasillo.Text = Ubica.IDPasillo
						lblLado.Text = Ubica.IDLado
						lblXY.Text = Ubica.PosX & ", " & Ubica.PosY
						lblNombreUbicacion.Text = IIf(Ubica.NombreUbicacion = Nothing, "-", Ubica.NombreUbicacion).Replace(",", "-")
						dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacion")
						Me.ActiveForm = Me.frmUbicacion
					Else
						' Te manda el error si es que truena
						' Libera la nunbicacion temporal
						Dim UbicaRegreso As New ConfirmaUbica_Class
						UbicaRegreso.RechazaConjuntoParaConfirmaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
						dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
						erroMsg.Text = Confirma.ErrorStr
						Me.ActiveForm = Me.frmError
					End If

				Else
					' For a pallet already in the list, nothing is added and the current head of
					' each stored list is shown. For example, vsector "3,1," shows "3".
					Dim Split() As String
					Split = vpallets.Split(",")
					lblPalletUbicacion.Text = Split(0)
					Split = Nothing
					Split = vsector.Split(",")
					lblSector.Text = Split(0)
					Split = Nothing
					Split = vpasillo.Split(",")
					lblPasillo.Text = Split(0)
					Split = Nothing
					Split = vlado.Split(",")
					lblLado.Text = Split(0)
					Split = Nothing
					Split = vposx.Split(",")
					' X and Y are joined into one label as "X,Y".
					lblXY.Text = Split(0)

					Split = Nothing
					Split = vposy.Split(",")
					lblXY.Text = lblXY.Text + "," + Split(0)
					Split = Nothing
					Split = vnombreubicacion.Split(",")
					lblNombreUbicacion.Text = Split(0)
					Split = Nothing
					dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacion")
					Me.ActiveForm = Me.frmUbicacion


				End If

			Else
				Dim UbicaRegreso As New Ubica_Class
				UbicaRegreso.RechazaConjuntoParaUbica(txtIDConjunto.Text, Me.User.Identity.Name)
				resetPallet()
				dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
				erroMsg.Text = Ubica.ErrorStr
				Me.ActiveForm = Me.frmError
			End If
		Else
			Me.ActiveForm = Me.frmError
		End If
		dataVariables = Nothing
		Ubica = Nothing
	End Sub

	' Boton Aceptar ir a UbicarPallet confirmación
	Public Sub cmdAceptaUbicacionIni_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim dataVariables As New VariablesRF_Class
		Dim lblPalletUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPalletUbicacion"), Label)
		Dim lblPalletConfirmacion As Label = CType(Me.PanelUbicacionConfirmacion.Content.FindControl("lblPalletConfirmacion"), Label)
		' Controla las pantallas - Evita el boton de regresar del radio
		If controlDePantallas("frmUbicacion") Then
			lblPalletConfirmacion.Text = lblPalletUbicacion.Text
			dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacionConfirmacion")
			Me.ActiveForm = Me.frmUbicacionConfirmacion
		Else
			Me.ActiveForm = Me.frmError
		End If
		dataVariables = Nothing
	End Sub

	' Boton Cancela confirmación de localidad 
	Public Sub cmdCancelaUbicacionIni_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim erroMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
		Dim dataVariables As New VariablesRF_Class
		Dim vconjuntos As String
		Dim vconjunto As Array
		Dim Confirma As ConfirmaUbica_Class
		Dim vmsgerror As String = Nothing

		If controlDePantallas("frmUbicacion") Then
			dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDPallet")
			vconjuntos = dataVariables.Valor
			' The trailing comma is removed before splitting, so "7,12," gives {"7","12"} instead
			' of a final empty entry.
			vconjuntos = vconjuntos.Substring(0, vconjuntos.Length - 1)
			vconjunto = vconjuntos.Split(",")
			' Every pallet is attempted even after a failure, and each failure is added to one
			' message separated by " | ".
			For i As Integer = 0 To vconjunto.Length - 1
				Confirma = New ConfirmaUbica_Class
				Confirma.RechazaConjuntoParaConfirmaUbica(vconjunto(i), Me.User.Identity.Name)
				If Confirma.Err Then
					vmsgerror &= "Pallet: " & vconjunto(i) & " " & Confirma.ErrorStr & " | "
				End If
			Next
			' Only a fully clean release resets the lists. Any failure sets FormaActual to "Menu",
			' so accepting the error leaves the module through goBack.
			If vmsgerror = Nothing Then
				resetPallet()
				dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
				Me.ActiveForm = Me.frmSeleccionPallet
			Else
				dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
				erroMsg.Text = vmsgerror
				Me.ActiveForm = Me.frmError
			End If
		Else
			Me.ActiveForm = Me.frmError
		End If
		dataVariables = Nothing
		vconjunto = Nothing
	End Sub

	' Boton Aceptar confirmación de localidad 
	Public Sub cmdAceptaConfirmacionFin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim txtLocalidadConfirma As TextBox = CType(Me.PanelUbicacionConfirmacion.Content.FindControl("txtLocalidadConfirma"), TextBox)
		Dim erroMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
		Dim txtIDConjunto As TextBox = CType(Me.PanelSeleccionPallet.Content.FindControl("txtIDConjunto"), TextBox)
		Dim lblPalletUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPalletUbicacion"), Label)
		Dim lblSector As Label = CType(Me.PanelUbicacion.Content.FindControl("lblSector"), Label)
		Dim lblPasillo As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPasillo"), Label)
		Dim lblLado As Label = CType(Me.PanelUbicacion.Content.FindControl("lblLado"), Label)
		Dim lblXY As Label = CType(Me.PanelUbicacion.Content.FindControl("lblXY"), Label)
		Dim lblNombreUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblNombreUbicacion"), Label)

		Dim dataVariables As New VariablesRF_Class
		Dim Confirma As New ConfirmaUbica_Class
		Dim nuevaLinea() As String
		Dim IDUbicacion As String
		Dim IDPallet As String
		Dim IDRol As Int64
		Dim vpallets As String = ""
		Dim vubicacion As String = ""
		Dim vsector As String = ""
		Dim vpasillo As String = ""
		Dim vlado As String = ""
		Dim vposx As String = ""
		Dim vposy As String = ""
		Dim vnombreubicacion As String = ""
		Dim palletssaved As String = ""

		' Controla las pantallas - Evita el boton de regresar del radio
		If controlDePantallas("frmUbicacionConfirmacion") Then
			' Obtiene el IDConjunto confirmado valido
			dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDUbicacion")
			' Element 0 of each list is the pallet and location currently on screen.
			nuevaLinea = dataVariables.Valor.Split(",")
			IDUbicacion = nuevaLinea(0)
			dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDPallet")
			nuevaLinea = dataVariables.Valor.Split(",")
			IDPallet = nuevaLinea(0)
			dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
			IDRol = dataVariables.Valor
			' Controla que sea la localidad obtenida por el modulo confirma
			If Trim(txtLocalidadConfirma.Text) = IDUbicacion Then
				Confirma.ConfirmaUbicacion(IDPallet, Me.User.Identity.Name, IDRol, 0)
				If Not Confirma.Err Then
					txtLocalidadConfirma.Text = Nothing
					' nuevaLinea still holds the IDPallet split. Length 2 means a single pending
					' entry plus the empty element after the trailing comma, such as "7," giving
					' {"7",""}, so the batch is finished and resetPallet also clears PalletSaved.
					If nuevaLinea.Length = 2 Then
						' Pantalla Seleccion pallet 
						resetPallet()
						dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
						Me.ActiveForm = Me.frmSeleccionPallet
					Else
						' Pantalla ubica siguiente
						vpallets = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPallet") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPallet"))
						vubicacion = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
						vsector = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDSector") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDSector"))
						vpasillo = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPasillo") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPasillo"))
						vlado = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDLado") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDLado"))
						vposx = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosX") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosX"))
						vposy = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosY") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "IDPosY"))
						vnombreubicacion = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion"))
						palletssaved = IIf(dataVariables.ObtieneValor(Me.User.Identity.Name, "PalletSaved") = Nothing, "", dataVariables.ObtieneValor(Me.User.Identity.Name, "PalletSaved"))
						nuevaLinea = vpallets.Split(",")
						lblPalletUbicacion.Text = nuevaLinea(1)
						vpallets = vpallets.Substring(vpallets.IndexOf(",") + 1)
						nuevaLinea = vubicacion.Split(",")
						vubicacion = vubicacion.Substring(vubicacion.IndexOf(",") + 1)
						nuevaLinea = vsector.Split(",")
						lblSector.Text = nuevaLinea(1)
						vsector = vsector.Substring(vsector.IndexOf(",") + 1)
						nuevaLinea = vpasillo.Split(",")
						lblPasillo.Text = nuevaLinea(1)
						vpasillo = vpasillo.Substring(vpasillo.IndexOf(",") + 1)
						nuevaLinea = vlado.Split(",")
						lblLado.Text = nuevaLinea(1)
						vlado = vlado.Substring(vlado.IndexOf(",") + 1)
						nuevaLinea = vposx.Split(",")
						lblXY.Text = nuevaLinea(1)
						vposx = vposx.Substring(vposx.IndexOf(",") + 1)
						nuevaLinea = vposy.Split(",")
						lblXY.Text = lblXY.Text & "," & nuevaLinea(1)
						vposy = vposy.Substring(vposy.IndexOf(",") + 1)
						nuevaLinea = vnombreubicacion.Split(",")
						lblNombreUbicacion.Text = nuevaLinea(1)
						vnombreubicacion = vnombreubicacion.Substring(vnombreubicacion.IndexOf(",") + 1)

						' The confirmed pallet is prepended to PalletSaved, which cmdVista_Click
						' later lists.
						dataVariables.Escribe(Me.User.Identity.Name, "PalletSaved", IDPallet & "," & palletssaved)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPallet", vpallets)
						dataVariables.Escribe(Me.User.Identity.Name, "IDUbicacion", vubicacion)
						dataVariables.Escribe(Me.User.Identity.Name, "IDSector", vsector)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPasillo", vpasillo)
						dataVariables.Escribe(Me.User.Identity.Name, "IDLado", vlado)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPosX", vposx)
						dataVariables.Escribe(Me.User.Identity.Name, "IDPosY", vposy)
						dataVariables.Escribe(Me.User.Identity.Name, "NombreUbicacion", vnombreubicacion)
						dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacion")
						Me.ActiveForm = Me.frmUbicacion
					End If
				Else
					' A confirmation failure sets FormaActual to "Menu", so accepting the error
					' leaves the module.
					dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
					erroMsg.Text = Confirma.ErrorStr
					Me.ActiveForm = Me.frmError
				End If
			Else
				' A wrong location returns to frmUbicacion after the error, with the lists
				' unchanged so the same pallet can be retried.
				dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacion")
				erroMsg.Text = "Ubicacion erronea"
				txtLocalidadConfirma.Text = Nothing
				Me.ActiveForm = Me.frmError
			End If
		Else
			Me.ActiveForm = Me.frmError
		End If
		dataVariables = Nothing
		Confirma = Nothing

	End Sub

	' Boton acepta volver al Menu
	Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' Leaves for the default sub-menu without clearing any stored variables.
		RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
	End Sub

	' Boton acepta volver al Menu
	Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' Goes back to whatever form FormaActual names, or to the menu when it is "Menu".
		errorResume()
	End Sub

	' Boton Menu, regresa al Menu
	Public Sub cmdMenuInicio_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' Leaving is allowed only from the selection form. goBack then deletes all of the user's
		' workflow variables.
		If controlDePantallas("frmSeleccionPallet") Then
			goBack()
		Else
			Me.ActiveForm = Me.frmError
		End If
	End Sub

	''' <summary>
	''' Refills the labels of the form named by _pantalla from the stored lists. Only the location
	''' form needs data; the selection and confirmation forms have nothing to load.
	''' </summary>
	Sub _ActivaPantalla(ByVal _pantalla As String)
		'- EL refresh
		Dim dataVariables As New VariablesRF_Class
		' Selecciona las pantallas
		Select Case _pantalla
			Case "frmSeleccionPallet"
				' Nada que cargar sigue en el inicio
			Case "frmUbicacion", "frmDetallePallets"
				Dim lblSector As Label = CType(Me.PanelUbicacion.Content.FindControl("lblSector"), Label)
				Dim lblPasillo As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPasillo"), Label)
				Dim lblLado As Label = CType(Me.PanelUbicacion.Content.FindControl("lblLado"), Label)
				Dim lblXY As Label = CType(Me.PanelUbicacion.Content.FindControl("lblXY"), Label)
				Dim lblNombreUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
				Dim lblPalletUbicacion As Label = CType(Me.PanelUbicacion.Content.FindControl("lblPalletUbicacion"), Label)
				dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacion")
				' Obtiene el primer pallet sin ubicar
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDPallet")
				Dim Split() As String
				' Only element 0 of each list is shown. An empty stored value yields an empty
				' label.
				Split = dataVariables.Valor.Split(",")
				lblPalletUbicacion.Text = Split(0)
				' Obtiene la primer localidad
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDSector")
				Split = Nothing
				Split = dataVariables.Valor.Split(",")
				lblSector.Text = Split(0)
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDPasillo")
				Split = Nothing
				Split = dataVariables.Valor.Split(",")
				lblPasillo.Text = Split(0)
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDLado")
				Split = Nothing
				Split = dataVariables.Valor.Split(",")
				lblLado.Text = Split(0)
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDPosX")
				Split = Nothing
				Split = dataVariables.Valor.Split(",")
				lblXY.Text = Split(0)
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "IDPosY")
				Split = Nothing
				Split = dataVariables.Valor.Split(",")
				lblXY.Text = lblXY.Text & "," & Split(0)
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "NombreUbicacion")
				Split = Nothing
				Split = dataVariables.Valor.Split(",")
				lblNombreUbicacion.Text = Split(0)
			Case "frmUbicacionConfirmacion"
				' Nada que cargar sigue en el inicio
		End Select
	End Sub
	''' <summary>
	''' Shows the pallets already confirmed in this batch (PalletSaved) in the olConjuntos list.
	''' </summary>
	Public Sub cmdVista_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim erroMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
		Dim olConjuntos As ObjectList = CType(Me.PanelDetallePallets.Content.FindControl("olConjuntos"), ObjectList)
		Dim clase As New Conjunto_Class
		Dim dataVariable As New VariablesRF_Class
		Dim conjuntosSaved As String = dataVariable.ObtieneValor(Me.User.Identity.Name, "PalletSaved")
		Dim dataset As DataSet
		' An empty PalletSaved is replaced with the single comma, which the check below treats as
		' "nothing confirmed".
		conjuntosSaved = IIf(conjuntosSaved = Nothing, ",", conjuntosSaved)
		' The saved list is formatted by DarFormatoSQLCadenaConComas and trimmed before being used
		' as the key for the container query.
		clase.IDConjunto = Trim(DarFormatoSQLCadenaConComas(conjuntosSaved))
		If conjuntosSaved <> "," Then
			dataset = clase.SeleccionaLlaveContenedor
			If Not clase.Err Then
				olConjuntos.DataSource = dataset
				olConjuntos.MoreText = "Ver"
				olConjuntos.DataBind()
				' frmDetallePallets is recorded so that controlDePantallas and _ActivaPantalla
				' know the detail list is showing.
				dataVariable.Escribe(Me.User.Identity.Name, "FormaActual", "frmDetallePallets")
				Me.ActiveForm = Me.frmDetallePallets
			Else
				erroMsg.Text = clase.ErrorStr
				Me.ActiveForm = Me.frmError
			End If
		Else
			erroMsg.Text = "No se selecciono ningun Contenedor"
			Me.ActiveForm = Me.frmError
		End If

		dataVariable = Nothing
		clase = Nothing
	End Sub

	''' <summary>
	''' Any command on a listed pallet simply returns to the location form. The labels there are not
	''' refilled here.
	''' </summary>
	Public Sub olConjuntos_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
		Dim data As New VariablesRF_Class
		data.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacion")
		Me.ActiveForm = Me.frmUbicacion
	End Sub

	''' <summary>
	''' Adds the shared "Seleccionar" command each time the object list shows its commands.
	''' </summary>
	Public Sub addCommand(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
		Dim olConjuntos As ObjectList = CType(Me.PanelDetallePallets.Content.FindControl("olConjuntos"), ObjectList)
		olConjuntos.Commands.Add(cmdSelConjunto)
	End Sub

	Public Sub cmdCancelarTipoSalida_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim data As New VariablesRF_Class
		data.Escribe(Me.User.Identity.Name, "FormaActual", "frmUbicacion")
		Me.ActiveForm = Me.frmUbicacion
	End Sub

#End Region

#Region "Declaraciones"
	''' <summary>
	''' Created anew on every Page_Load, so addCommand always has an instance on postbacks.
	''' </summary>
	Public cmdSelConjunto As ObjectListCommand
#End Region

	''' <summary>
	''' Restores or starts the workflow only on the first, non-postback request; postbacks are
	''' handled by the button handlers. The style step at the end runs on every request.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
		Dim dataVariables As New VariablesRF_Class
		cmdSelConjunto = New ObjectListCommand("Seleccionar", "Seleccionar")
		If Not Page.IsPostBack Then
			If ValidaPermisos(True) Then
				' A stored URL that is another page means another module was left unfinished, so
				' the user is sent back there.
				dataVariables.SeleccionaProceso(Me.User.Identity.Name, "URL")
				If Not dataVariables.Err And dataVariables.Valor <> Nothing Then
					If dataVariables.Valor <> "/LORSANIX/Radio/TareaAutomatica/ra_Arrastre.aspx" Then
						RedirectToMobilePage(dataVariables.Valor)
					End If
				End If
				dataVariables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_Arrastre.aspx")
				' FormaSubMenu is taken from the query string and later read by goBack to choose
				' the sub-menu to return to.
				dataVariables.Escribe(Me.User.Identity.Name, "FormaSubMenu", Me.Page.Request.QueryString.Get("FormaSubMenu"))
				If _usuarioBodega() Then
					' A stored FormaActual means a resumed session. Its labels are refilled and
					' the form is activated, and a stored "Menu" leads straight to goBack.
					dataVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
					If Not dataVariables.Err Then
						_ActivaPantalla(dataVariables.Valor)
						errorResume()
					Else
						'Este es la primer pantalla despues de comparar el usuario con solo una bodega
						dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionPallet")
						Me.ActiveForm = Me.frmSeleccionPallet
					End If
				Else
					' A warehouse or session failure shows the error set by _usuarioBodega.
					' FormaActual "Menu" makes accepting it leave the module.
					dataVariables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
					Me.ActiveForm = Me.frmError
				End If
			Else
				Me.ActiveForm = Me.frmNoAcceso
			End If

		End If
		AsignaEstiloRF(Me.ActiveForm)
	End Sub

	''' <summary>
	''' When the page's view state has expired, the user is sent to the timeout page instead of
	''' processing the postback.
	''' </summary>
	Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
		RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
	End Sub

End Class
