' Exposes one web method that loads a set (conjunto) record by its key and then runs the intake
' verification on the values stored for that set: quantity, product, quality state, the three lot
' numbers, expiry date and packing counts. An error from either step is copied into the returned
' ResultadoWS_Class. When no error occurs, the result is returned as it was constructed.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

<WebService(Namespace:="http://tempuri.org/")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
Public Class IngresoWMS
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function VerificacionAutomaticaPorConjunto(ByVal _IDConjunto As String, ByVal _IDUsuario As String) As ResultadoWS_Class
        Dim L_VerificaIngreso_Class As New VerificaIngreso_Class
        Dim L_Conjunto_Class As New Conjunto_Class
        Dim L_ResultadoWS_Class As New ResultadoWS_Class
        L_Conjunto_Class.IDConjunto = _IDConjunto
        L_Conjunto_Class.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If L_Conjunto_Class.Err = False Then
            ' The loaded record's values are passed through unchanged. The -1 and "NO" arguments
            ' are fixed for every call made from this method.
            L_VerificaIngreso_Class.VerificaIngreso(_IDConjunto, _IDUsuario, L_Conjunto_Class.Cantidad, -1, "NO", _
                L_Conjunto_Class.IDProducto, L_Conjunto_Class.IDEstadoCalidad, L_Conjunto_Class.LoteFabricante, _
                L_Conjunto_Class.LoteProveedor, L_Conjunto_Class.LoteInterno, L_Conjunto_Class.FechaCaducidad, _
                L_Conjunto_Class.CajaXConjunto, L_Conjunto_Class.UnidadXCaja)
            ' Only a failure is copied. A successful verification leaves the result's Err and
            ' ErrorStr at their constructed values.
            If L_VerificaIngreso_Class.Err = True Then
                L_ResultadoWS_Class.Err = L_VerificaIngreso_Class.Err
                L_ResultadoWS_Class.ErrorStr = L_VerificaIngreso_Class.ErrorStr
            End If
        Else
            ' When the key lookup fails, verification never runs, so the error reported is the
            ' lookup's own error.
            L_ResultadoWS_Class.Err = L_Conjunto_Class.Err
            L_ResultadoWS_Class.ErrorStr = L_Conjunto_Class.ErrorStr
        End If
        L_Conjunto_Class = Nothing
        L_VerificaIngreso_Class = Nothing
        Return L_ResultadoWS_Class
    End Function
End Class
