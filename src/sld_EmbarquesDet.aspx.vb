Imports System.Data.SqlClient

Public Class sld_EmbarquesDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el método siguiente.
    'Se debe modificar mediante el Diseñador de Web Forms. 
    'No lo modifique con el editor de código.

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    Private Sub AsignaControles(ByVal _Embarque As Embarque_Class)
        txtEmbarque.Text = _Embarque.IDEmbarque
        txtBodegaID.Text = CStr(_Embarque.IDBodega)
        txtBodegaDesc.Text = _Embarque.NombreBodega
        txtCompaniaID.Text = CStr(_Embarque.IDCompania)
        txtCompaniaDesc.Text = _Embarque.NombreCompania
        txtTipoEmbarqueID.Text = CStr(_Embarque.IDTipoEmbarque)
        txtTipoEmbarqueDesc.Text = _Embarque.NombreTipoEmbarque

        txtFechaSurtido.Text = CStr(IIf(_Embarque.FechaSurtido = #12:00:00 AM#, Nothing, General_Module.ConvierteFecha(_Embarque.FechaSurtido)))
        txtFechaEntrega.Text = CStr(IIf(_Embarque.FechaEntrega = #12:00:00 AM#, Nothing, General_Module.ConvierteFecha(_Embarque.FechaEntrega)))

        txtObs.Text = _Embarque.Observacion
        txtNota1.Text = _Embarque.Nota1
        txtNota2.Text = _Embarque.Nota2
    End Sub

    Private Sub refreshCampos()
        Dim _Embarque As New Embarque_Class
        _Embarque.IDEmbarque = Me.Page.Request.QueryString.Get("IDDocumento").Trim
        _Embarque.SeleccionaProceso()
        If _Embarque.Err Then
            Common_Class.DisplayError(Me, _Embarque.ErrorStr, False)
        Else
            AsignaControles(_Embarque)
        End If
        _Embarque = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            'Evita que presionen el botón de regreso (atrás) en el navegador
            _Seguridad.EliminaCookie(Me.Page)
        End If
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 1, 4, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtUrl.Text = Me.Page.Request.QueryString.Get("Url") + "?BodegaID=" & Me.Page.Request.QueryString.Get("BodegaID")

            refreshCampos()
        End If
    End Sub

End Class
