''' <summary>
''' Maintains one substitute-product record keyed by four query-string values: IDDestino,
''' IDCompania, IDProductoBase and IDProductoSustituto. When all four are "0" the page adds a record
''' from the text boxes. When all four are nonzero it loads the record, locks the key fields and
''' modifies or deletes it. Page_Load runs the permission check on every request and picks the mode
''' only on the first load. Accept validates dates and numbers before Actualiza, and Delete calls
''' Elimina; each builds a fresh ProductoSustituto_Class, checks its Err flag and shows either
''' ErrorStr or a message.
''' </summary>
Public Class ProductoSustituto_ABC
   Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

   'El Diseñador de Web Forms requiere esta llamada.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

   End Sub

   'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
   Private designerPlaceholderDeclaration As System.Object

   Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
      'CODEGEN: Requerido por el Diseñador de Web Forms de ASP.NET
      'No lo modifique con el editor de código.
      InitializeComponent()

   End Sub

#End Region

   ''' <summary>
   ''' Deletes the record named by the query-string keys, not the text boxes. On success it shows a
   ''' message and redirects to the catalog list.
   ''' </summary>
   Private Sub Elimina()

      Dim _ProductoSustituto As New ProductoSustituto_Class

      _ProductoSustituto.IDDestino = Me.Request.QueryString.Get("IDDestino").Trim
      _ProductoSustituto.IDCompania = CLng(Me.Request.QueryString.Get("IDCompania"))
      _ProductoSustituto.IDProductoBase = Me.Request.QueryString.Get("IDProductoBase").Trim
      _ProductoSustituto.IDProductoSustituto = Me.Request.QueryString.Get("IDProductoSustituto").Trim

      _ProductoSustituto.Elimina()

      If _ProductoSustituto.Err Then
         Common_Class.DisplayError(Me, _ProductoSustituto.ErrorStr)
      Else
         Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
         Me.Response.Redirect("/LORSANIX/Catalogos/ProductoSustituto.aspx")
      End If

      _ProductoSustituto = Nothing

   End Sub

   ''' <summary>
   ''' Clears the entry fields after a successful add so another record can be typed in. The company
   ''' fields are not cleared, so the company filled from the session stays in place.
   ''' </summary>
   Private Sub Inicializa()

      txtIDDestino.Text = Nothing
      txtNombreDestino.Text = Nothing
      txtIDProductoBase.Text = Nothing
      txtNombreProductoBase.Text = Nothing
      txtIDProductoSustituto.Text = Nothing
      txtNombreProductoSustituto.Text = Nothing
      txtPrioridad.Text = Nothing
      txtFactorSustitucionA.Text = Nothing
      txtFactorSustitucionB.Text = Nothing
      txtFechaInicio.Text = Nothing
      txtFechaFin.Text = Nothing

   End Sub

   ''' <summary>
   ''' Copies the non-key fields from the form into the object. CInt throws on non-numeric text, so
   ''' callers must validate first, as cmdAceptar_ServerClick does. CInt also rounds text that
   ''' IsNumeric accepts, for example "2.6" becomes 3 and "2.5" becomes 2.
   ''' </summary>
   Private Sub AsignaPropiedades(ByVal _ProductoSustituto As ProductoSustituto_Class)

      _ProductoSustituto.Prioridad = CInt(txtPrioridad.Text)
      _ProductoSustituto.FactorSustitucionA = CInt(txtFactorSustitucionA.Text)
      _ProductoSustituto.FactorSustitucionB = CInt(txtFactorSustitucionB.Text)
      _ProductoSustituto.FechaInicio = ConvierteFecha(txtFechaInicio.Text)
      _ProductoSustituto.FechaFin = ConvierteFecha(txtFechaFin.Text)

   End Sub

   Private Sub Actualiza()

      'Crea una nueva instancia (objeto) de la clase
      Dim _ProductoSustituto As New ProductoSustituto_Class

      ' Non-key values are assigned before the branch, so Agrega and Modifica both receive the
      ' same data.
      Call AsignaPropiedades(_ProductoSustituto)

      ' Add mode applies only when every key is exactly "0". VB's And evaluates all four
      ' comparisons. The company key comes from txtIDCompania, which Page_Load filled from
      ' Session("Cia").
      If Me.Request.QueryString.Get("IDDestino") = "0" And Me.Request.QueryString.Get("IDCompania") = "0" And _
      Me.Request.QueryString.Get("IDProductoBase") = "0" And Me.Request.QueryString.Get("IDProductoSustituto") = "0" Then
         _ProductoSustituto.IDDestino = txtIDDestino.Text.Trim
         _ProductoSustituto.IDCompania = CLng(txtIDCompania.Text)
         _ProductoSustituto.IDProductoBase = txtIDProductoBase.Text.Trim
         _ProductoSustituto.IDProductoSustituto = txtIDProductoSustituto.Text.Trim
         _ProductoSustituto.Agrega()

      Else
         ' In modify mode the keys come from the query string because the key text boxes were made
         ' non-editable.
         _ProductoSustituto.IDDestino = Me.Request.QueryString.Get("IDDestino").Trim
         _ProductoSustituto.IDCompania = CLng(Me.Request.QueryString.Get("IDCompania"))
         _ProductoSustituto.IDProductoBase = Me.Request.QueryString.Get("IDProductoBase").Trim
         _ProductoSustituto.IDProductoSustituto = Me.Request.QueryString.Get("IDProductoSustituto").Trim
         _ProductoSustituto.Modifica()
      End If

      If _ProductoSustituto.Err Then
         Common_Class.DisplayError(Me, _ProductoSustituto.ErrorStr)
      Else
         ' Repeats the mode test to choose the follow-up. After an add the user stays on the page
         ' with cleared fields; after a modify the page redirects back to the list.
         If Me.Request.QueryString.Get("IDDestino") = "0" And Me.Request.QueryString.Get("IDCompania") = "0" And _
         Me.Request.QueryString.Get("IDProductoBase") = "0" And Me.Request.QueryString.Get("IDProductoSustituto") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
            Call Inicializa()
         Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
            Me.Response.Redirect("/LORSANIX/Catalogos/ProductoSustituto.aspx")
         End If

      End If

      _ProductoSustituto = Nothing

   End Sub

   ''' <summary>
   ''' Mirrors AsignaPropiedades in the other direction and adds the descriptive name fields, which
   ''' the object supplies after SeleccionaProceso.
   ''' </summary>
   Private Sub AsignaControles(ByVal _ProductoSustituto As ProductoSustituto_Class)
      'Asigna las propiedades de la clase a los controles respectivos del formato
      txtIDDestino.Text = _ProductoSustituto.IDDestino
      txtNombreDestino.Text = _ProductoSustituto.NombreDestino
      txtIDCompania.Text = CStr(_ProductoSustituto.IDCompania)
      txtNombreCompania.Text = _ProductoSustituto.NombreCompania
      txtIDProductoBase.Text = _ProductoSustituto.IDProductoBase
      txtNombreProductoBase.Text = _ProductoSustituto.NombreProductoBase
      txtIDProductoSustituto.Text = _ProductoSustituto.IDProductoSustituto
      txtNombreProductoSustituto.Text = _ProductoSustituto.NombreProductoSustituto
      txtPrioridad.Text = CStr(_ProductoSustituto.Prioridad)
      txtFactorSustitucionA.Text = CStr(_ProductoSustituto.FactorSustitucionA)
      txtFactorSustitucionB.Text = CStr(_ProductoSustituto.FactorSustitucionB)
      txtFechaInicio.Text = ConvierteFecha(_ProductoSustituto.FechaInicio)
      txtFechaFin.Text = ConvierteFecha(_ProductoSustituto.FechaFin)

   End Sub

   ''' <summary>
   ''' Loads the record for the four query-string keys. The controls are filled only when the load
   ''' reports no error.
   ''' </summary>
   Private Sub refreshCampos()

      Dim _ProductoSustituto As New ProductoSustituto_Class

      _ProductoSustituto.IDDestino = Me.Request.QueryString.Get("IDDestino").Trim
      _ProductoSustituto.IDCompania = CLng(Me.Request.QueryString.Get("IDCompania"))
      _ProductoSustituto.IDProductoBase = Me.Request.QueryString.Get("IDProductoBase").Trim
      _ProductoSustituto.IDProductoSustituto = Me.Request.QueryString.Get("IDProductoSustituto").Trim
      _ProductoSustituto.SeleccionaProceso()

      If _ProductoSustituto.Err Then
         Common_Class.DisplayError(Me, _ProductoSustituto.ErrorStr)
      Else
         Call AsignaControles(_ProductoSustituto)
      End If

      _ProductoSustituto = Nothing

   End Sub

   ''' <summary>
   ''' Read-only view used when Detalle=SI: hides every action button and date picker and locks the
   ''' data fields.
   ''' </summary>
   Private Sub InhabilitaDetalle()

      cmdAceptar.Visible = False
      cmdBorrar.Visible = False
      cmdBorrarBloque.Visible = False
      Common_Class.NoEditable(txtPrioridad)
      Common_Class.NoEditable(txtFactorSustitucionA)
      Common_Class.NoEditable(txtFactorSustitucionB)
      Common_Class.NoEditable(txtFechaInicio)
      cmdFechaInicio.Visible = False
      Common_Class.NoEditable(txtFechaFin)
      cmdFechaFin.Visible = False

   End Sub

   ''' <summary>
   ''' In modify mode the keys identify the existing record. Their text boxes and lookup buttons are
   ''' therefore locked, and the delete buttons are enabled.
   ''' </summary>
   Private Sub InhabilitaModifica()

      cmdBorrar.Disabled = False
      cmdBorrarBloque.Disabled = False
      Common_Class.NoEditable(txtIDDestino)
      cmdDestino.Visible = False
      Common_Class.NoEditable(txtIDProductoBase)
      cmdProductoBase.Visible = False
      Common_Class.NoEditable(txtIDProductoSustituto)
      cmdProductoSustituto.Visible = False

      If Me.Request.QueryString.Get("Detalle") = "SI" Then
         Call InhabilitaDetalle()
      End If

   End Sub

   ''' <summary>
   ''' Runs on every request, so button visibility is recomputed on postbacks too. The first Valida
   ''' call checks access to option 82; if it fails, the user is redirected away. The last argument
   ''' selects the action: 4 for modify, 2 for add and 3 for both delete buttons.
   ''' </summary>
   Private Sub ValidaPermisos()
      'Permisos del OPCION menu
      Dim _Seguridad As New Seguridad_Class
      If Me.IsPostBack = True Then
         _Seguridad.EliminaCookie(Me.Page)
      End If
      ' 82 	Incides de producto sustituto
      If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 82) Then
         Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
      Else
         ' Valida si es posible agregar o modificar
         If Me.Request.QueryString.Get("IDDestino") <> "0" And Me.Request.QueryString.Get("IDCompania") <> "0" And _
         Me.Request.QueryString.Get("IDProductoBase") <> "0" And Me.Request.QueryString.Get("IDProductoSustituto") <> "0" Then

            ' Modify permission applies only when all four keys are nonzero. Any "0" key falls to
            ' the add-permission check.
            cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 82, 4)
         Else

            cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 82, 2)
         End If

         ' Valida si es posible borrar
         cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 82, 3)
         cmdBorrarBloque.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 82, 3)
      End If

      _Seguridad = Nothing

   End Sub

   ''' <summary>
   ''' Security runs first so an unauthorized user is redirected before any record is loaded. Mode
   ''' selection and data loading happen only on the first request; postbacks keep the values
   ''' already in the controls.
   ''' </summary>
   Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      '-----------------------------------------------------------------------
      'Inicio de seguridad
      Call ValidaPermisos()
      'Fin de seguridad
      '-----------------------------------------------------------------------

      If Not Page.IsPostBack Then

         lblUsuario.Text = User.Identity.Name

         If Me.Request.QueryString.Get("IDDestino") <> "0" And Me.Request.QueryString.Get("IDCompania") <> "0" And _
         Me.Request.QueryString.Get("IDProductoBase") <> "0" And Me.Request.QueryString.Get("IDProductoSustituto") <> "0" Then
            ' Order matters here: the page locks the controls first, then refreshCampos loads the
            ' stored values into them.
            cmdAceptar.Value = "Modificar"
            Call InhabilitaModifica()
            Call refreshCampos()
         Else
            ' In add mode the company is the one stored in the session, not one taken from the
            ' query string.
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
         End If
      End If

   End Sub

   ''' <summary>
   ''' Checks are nested so only the first failing one is reported: start-date format, end-date
   ''' format, date order, then numeric fields. Actualiza runs only when all checks pass.
   ''' </summary>
   Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
      'Se hace primero esta validació para que no interfiera con el siguiente if
      Dim bResFechaInicio As Boolean = True
      Dim bResFechaFin As Boolean = True

      ' An empty date field skips the format check and leaves its flag True.
      If txtFechaInicio.Text <> Nothing Then
         bResFechaInicio = ValidaFecha(txtFechaInicio.Text.Trim)
      End If

      If txtFechaFin.Text <> Nothing Then
         bResFechaFin = ValidaFecha(txtFechaFin.Text.Trim)
      End If

      If bResFechaInicio Then

         If bResFechaFin Then

            Dim FechaIni As Date = ConvierteFecha(txtFechaInicio.Text.Trim)
            Dim FechaFin As Date = ConvierteFecha(txtFechaFin.Text.Trim)

            ' Uses <= so a start date equal to the end date is accepted, giving a one-day range.
            If FechaIni <= FechaFin Then
               ' Guards the CInt conversions in AsignaPropiedades. All three fields must pass
               ' IsNumeric.
               If IsNumeric(txtPrioridad.Text) And IsNumeric(txtFactorSustitucionA.Text) And IsNumeric(txtFactorSustitucionB.Text) Then
                  Call Actualiza()
               Else
                  Common_Class.DisplayError(Me, "La prioridad y los factores de sustitución deben ser numéricos")
               End If
            Else
               Common_Class.DisplayError(Me, "La fecha de inicio debe ser menor o igual a la fecha fin")
            End If

         Else
            Common_Class.DisplayError(Me, "El formato de la fecha fin es incorrecto")
         End If

      Else
         Common_Class.DisplayError(Me, "El formato de la fecha de inicio es incorrecto")
      End If

   End Sub

   ''' <summary>
   ''' Elimina takes its keys from the query string, so it acts on the record this page was opened
   ''' for.
   ''' </summary>
   Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
      Call Elimina()
   End Sub

End Class
