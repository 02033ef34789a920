' Web Forms page that adds or deletes the record linking a bodega, an equipo and a ubicacion,
' keyed by the IDBodega, IDEquipo and IDUbicacion query string values. When all three are "0" the
' page is in add mode. When all three differ from "0", the existing record is loaded read-only and
' can only be deleted. Page_Load always runs ValidaPermisos first, which decides which buttons are
' visible. Only then does it fill the form on the first request. Adding goes through
' ValidaUbicacion, then ExisteUbicacion, before EquipoUbicacion_Class.Agrega is called.
Option Strict On
Option Explicit On

Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class EquipoUbicacion_ABC
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Compared with Ubicacion_Class.IDUsoUbicacion, so a location whose use code is 3 is refused
    ''' by ValidaUbicacion.
    ''' </summary>
    Private Enum UsoUbicacion As Integer
        Anden = 3
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes using the query string keys rather than the text boxes, so it acts on the record the
    ''' page was opened for.
    ''' </summary>
    Private Sub Elimina()
        Dim c As EquipoUbicacion_Class

        c = New EquipoUbicacion_Class

        c.IDBodega = CInt(CLng(Page.Request.QueryString.Get("IDBodega")))
        c.IDEquipo = CInt(Page.Request.QueryString.Get("IDEquipo"))
        c.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))
        ' Errors are read from the object after the call, not from an exception, so c.Err() must
        ' be checked before trusting the result.
        c.Elimina()

        If c.Err() Then
            Common_Class.DisplayError(Me, c.ErrorStr())
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            ' Response.Redirect ends the response here, so the line that clears c runs only on the
            ' error path.
            Response.Redirect("/LORSANIX/Catalogos/EquipoUbicacion.aspx")
        End If

        c = Nothing
    End Sub

    ''' <summary>
    ''' Called after a successful add so the next entry starts from an empty form.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDEquipo.Text = Nothing
        txtNombreEquipo.Text = Nothing
        txtIDUbicacion.Text = Nothing
        txtCapacidad.Text = Nothing
        txtIDNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtIDPasillo.Text = Nothing
        txtIDLado.Text = Nothing
        txtPosX.Text = Nothing
        txtPosY.Text = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when no EquipoUbicacion record is counted for this bodega and ubicacion
    ''' pair. Only those two keys are set, so the equipo plays no part in the check.
    ''' </summary>
    Private Function ExisteUbicacion() As Boolean
        Dim oCla As EquipoUbicacion_Class
        Dim lngCuenta As Long

        lngCuenta = CLng(0)
        oCla = New EquipoUbicacion_Class

        ' Safe to convert without checks only because ValidaUbicacion calls this after its
        ' IsNumeric test.
        oCla.IDBodega = CInt(CLng(txtIDBodega.Text))
        oCla.IDUbicacion = CLng(txtIDUbicacion.Text)
        lngCuenta = CLng(oCla.CuentaPorCondicion(EquipoUbicacion_Class.OpcionCuenta.CuentaPorUbicacion))

        If Not oCla.Err() Then
            If lngCuenta = 0 Then
                Return (True)
            Else
                Common_Class.DisplayError(Me, "No se puede agregar o modificar porque la ubicacion ya pertenece a otra Equipo")
                Return (False)
            End If
        Else
            Common_Class.DisplayError(Me, oCla.ErrorStr())
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Returns True only if both keys are numeric, the location loads without error, its use code
    ''' is not 3, and ExisteUbicacion also passes. Each failure shows its own message.
    ''' </summary>
    Private Function ValidaUbicacion() As Boolean
        Dim oUbi As Ubicacion_Class

        ' Or evaluates both tests; either non-numeric key stops the check before any CLng
        ' conversion can throw.
        If Not IsNumeric(txtIDBodega.Text) Or Not IsNumeric(txtIDUbicacion.Text) Then
            Common_Class.DisplayError(Me, "Capture una bodega y una ubicacion validas")
            Return (False)
        End If

        oUbi = New Ubicacion_Class

        oUbi.IDBodega = CInt(CLng(txtIDBodega.Text))
        oUbi.IDUbicacion = CLng(txtIDUbicacion.Text)
        oUbi.SeleccionaProceso()

        If Not oUbi.Err() Then
            If oUbi.IDUsoUbicacion <> CInt(UsoUbicacion.Anden) Then
                Return (ExisteUbicacion())
            Else
                Common_Class.DisplayError(Me, "No se puede agregar la ubicacion al anden porque es de uso anden")
                Return (False)
            End If
        Else
            Common_Class.DisplayError(Me, oUbi.ErrorStr())
            Return (False)
        End If

    End Function


    ''' <summary>
    ''' b starts False and is set only in add mode, so in any other mode the method does nothing and
    ''' shows no message.
    ''' </summary>
    Private Sub Actualiza()
        Dim c As EquipoUbicacion_Class
        Dim b As Boolean

        c = New EquipoUbicacion_Class

        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDEquipo") = "0" And Page.Request.QueryString.Get("IDUbicacion") = "0" Then
            b = ValidaUbicacion()

            If b Then
                c.IDBodega = CInt(CLng(txtIDBodega.Text))
                ' ValidaUbicacion does not check txtIDEquipo, so it must hold an integer for CInt
                ' to succeed.
                c.IDEquipo = CInt(txtIDEquipo.Text)
                c.IDUbicacion = CLng(txtIDUbicacion.Text)
                c.Agrega()
            End If
        End If

        ' Messages are shown only when Agrega was actually attempted; a failed validation has
        ' already shown its own error.
        If b Then
            If c.Err() Then
                Common_Class.DisplayError(Me, c.ErrorStr())
            Else
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            End If
        End If

        c = Nothing
    End Sub

    ''' <summary>
    ''' Copies the loaded record into the form, converting numeric fields with CStr; IDPasillo is
    ''' assigned without conversion.
    ''' </summary>
    Private Sub AsignaControles(ByVal _EquipoUbicacion As EquipoUbicacion_Class)
        txtIDBodega.Text = CStr(_EquipoUbicacion.IDBodega)
        txtNombreBodega.Text = _EquipoUbicacion.NombreBodega
        txtIDEquipo.Text = CStr(_EquipoUbicacion.IDEquipo)
        txtNombreEquipo.Text = _EquipoUbicacion.NombreEquipo
        txtIDUbicacion.Text = CStr(_EquipoUbicacion.IDUbicacion)
        txtCapacidad.Text = CStr(_EquipoUbicacion.Capacidad)
        txtIDNave.Text = CStr(_EquipoUbicacion.IDNave)
        txtIDArea.Text = CStr(_EquipoUbicacion.IDArea)
        txtIDSector.Text = CStr(_EquipoUbicacion.IDSector)
        txtIDPasillo.Text = _EquipoUbicacion.IDPasillo
        txtIDLado.Text = CStr(_EquipoUbicacion.IDLado)
        txtPosX.Text = CStr(_EquipoUbicacion.PosX)
        txtPosY.Text = CStr(_EquipoUbicacion.PosY)
    End Sub


    ''' <summary>
    ''' Loads the record selected by the three query string keys with the SeleccionaLlave option and
    ''' shows it, or shows the class error instead.
    ''' </summary>
    Private Sub refreshCampos()
        Dim c As EquipoUbicacion_Class

        c = New EquipoUbicacion_Class()

        c.IDBodega = CInt(CLng(Page.Request.QueryString.Get("IDBodega")))
        c.IDEquipo = CInt(Page.Request.QueryString.Get("IDEquipo"))
        c.IDUbicacion = CLng(Page.Request.QueryString.Get("IDUbicacion"))
        c.SeleccionaProceso(EquipoUbicacion_Class.OpcionConsulta.SeleccionaLlave)

        If c.Err() Then
            Common_Class.DisplayError(Me, c.ErrorStr())
        Else
            AsignaControles(c)
        End If

        c = Nothing
    End Sub

    ''' <summary>
    ''' In modify mode the three key fields are locked and their pickers hidden, because changing
    ''' them would point at a different record; the accept button is disabled while delete stays
    ''' enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        Common_Class.NoEditable(txtIDUbicacion)
        cmdUbicacion.Visible = False

        Common_Class.NoEditable(txtIDEquipo)
        cmdEquipo.Visible = False

    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, so button visibility is recomputed each time.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seguridad As Seguridad_Class

        seguridad = New Seguridad_Class

        ' The cookie is removed on postbacks before permissions are checked again.
        If Page.IsPostBack() = True Then
            seguridad.EliminaCookie(Page)
        End If


        ' Failing the base check sends the user to the invalid-access page before any button is
        ' configured.
        If seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 227) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Mirrors the mode test in Page_Load; the sixth argument differs between the modify
            ' path (4) and the add path (2).
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDEquipo") <> "0" And Page.Request.QueryString.Get("IDUbicacion") <> "0" Then
                cmdAceptar.Visible = seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 227, 4)
            Else
                cmdAceptar.Visible = seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 227, 2)
            End If

            ' Delete visibility uses its own check (3), independent of mode.
            cmdBorrar.Visible = seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 227, 3)
        End If

        seguridad = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Form fields are filled only on the first request, so values the user typed survive
        ' postbacks.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDEquipo") <> "0" And Page.Request.QueryString.Get("IDUbicacion") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Delegates to Actualiza, which only adds in add mode.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Delegates to Elimina, which uses the query string keys.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
