' Exposes web methods that turn a list of outbound orders into one shipment. AgregaEmbarque
' creates the shipment header, then one detail row, then links each order through
' IncorporaEmbarque. All of these steps use the same transaction object from TipoTransaccionDB,
' and each order is committed or rolled back on its own. The result is "1" or the first error
' text.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
Public Class ImportTMS
    Inherits System.Web.Services.WebService

    
    ''' <summary>
    ''' The list must hold at least one order, because element 0 supplies the bodega and compania.
    ''' Every order is then linked under those values, whatever its own values are.
    ''' </summary>
    <WebMethod()> _
    Public Function AgregaEmbarque(_ListaDocumentoSalida As List(Of DocumentoSalida_Class), _observacion As String) As String
        'Hace un WebService con las oredenes de salida en WMS para TMS
        Dim Embarque As New Embarque_Class
        Dim DetEmbarque As New DetalleEmbarque_Class
        Dim i As Integer
        ' Declared without a type, so cmd, commit and rollback are resolved at run time.
        Dim TransaccionDB
        Dim Retorno As String = ""
        TransaccionDB = TipoTransaccionDB("strConnSQL")

        Embarque.IDBodega = _ListaDocumentoSalida(0).IDBodega
        Embarque.IDCompania = _ListaDocumentoSalida(0).IDCompania
        ' The number is drawn before Agrega so that the header, the detail and every order link
        ' share it.
        Embarque.IDEmbarque = SecuenciaEmbarque(Embarque.IDBodega, Embarque.IDCompania)
        Embarque.IDTipoEmbarque = 1
        Embarque.FechaSurtido = Now.Date
        ' For example, a call made today sets FechaSurtido to today and FechaEntrega to tomorrow.
        Embarque.FechaEntrega = Now.Date.AddDays(1)
        Embarque.Observacion = _observacion
        Embarque.Agrega()

        ' If the header fails, its ErrorStr is returned and no detail is added and no order is
        ' touched.
        If Not Embarque.Err Then
            'Agrega detallle del embarque
            DetEmbarque.IDEmbarque = Embarque.IDEmbarque
            ' This fixed 1 matches the 1 passed as _IDDetalleEmbarque to IncorporaEmbarque below.
            DetEmbarque.IDDetalleEmbarque = 1
            DetEmbarque.IDEstadoEmbarque = 1
            DetEmbarque.IDTipoAgrupacion = 1
            DetEmbarque.IDBodega = Embarque.IDBodega
            ' Defaults are read per bodega and compania from the DetalleEmbarque configuration,
            ' using one field name for each property.
            DetEmbarque.CargaPiso = ConfiguracionDocumentoEmbarque_Class.readValorDefault(Embarque.IDBodega, Embarque.IDCompania, 1, "DetalleEmbarque", "CargaPiso")
            DetEmbarque.CargaCamion = "NO"
            DetEmbarque.AplicaSurtidoConsolidado = ConfiguracionDocumentoEmbarque_Class.readValorDefault(Embarque.IDBodega, Embarque.IDCompania, 1, "DetalleEmbarque", "AplicaSurtidoConsolidado")
            DetEmbarque.CierraEmbarqueAutomatico = ConfiguracionDocumentoEmbarque_Class.readValorDefault(Embarque.IDBodega, Embarque.IDCompania, 1, "DetalleEmbarque", "CierraEmbarqueAutomatico")
            DetEmbarque.MultipleAnden = ConfiguracionDocumentoEmbarque_Class.readValorDefault(Embarque.IDBodega, Embarque.IDCompania, 1, "DetalleEmbarque", "MultipleAnden")
            DetEmbarque.LiberaTareasSecuencias = ConfiguracionDocumentoEmbarque_Class.readValorDefault(Embarque.IDBodega, Embarque.IDCompania, 1, "DetalleEmbarque", "LiberaTareasSecuencias")
            DetEmbarque.Agrega()


            If Not DetEmbarque.Err Then
                'Modifica Ordenes de Salida para Embarque
                For i = 0 To _ListaDocumentoSalida.Count - 1
                    ' Each call commits or rolls back TransaccionDB itself, and Retorno keeps the
                    ' first order's error, or "1" when every order is linked.
                    Dim ResultadoOrden As String = IncorporaEmbarque(_ListaDocumentoSalida(i).IDDocumentoSalida, TransaccionDB, Embarque.IDEmbarque, 1, Embarque.IDBodega, Embarque.IDCompania)
                    ' With per-order results "1", "errA", "1", Retorno becomes "1", then "errA",
                    ' and then stays "errA".
                    If Retorno = "" OrElse Retorno = "1" Then Retorno = ResultadoOrden
                Next
            Else
                Retorno = DetEmbarque.ErrorStr
            End If
        Else
            Retorno = Embarque.ErrorStr

        End If

        Return (Retorno)
    End Function
    ''' <summary>
    ''' Generates the next shipment number for the given bodega and compania.
    ''' </summary>
    Function SecuenciaEmbarque(_IDBodega As String, _IDCompania As String) As String
        Dim s As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)
        Dim Rel As String

        s.IDBodega = _IDBodega
        s.IDCompania = _IDCompania
        Rel = s.GeneraSecuencia()

        Return Rel
    End Function
    Function IncorporaEmbarque(_IDDocumentoSalida As String, TransaccionDB As Object, _IDEmbarque As String, _IDDetalleEmbarque As String, _IDBodega As String, _IDCompania As String) As String
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim rslt As String
        ' The order's command is taken from the shared transaction, so AsignaEmbarque writes
        ' inside it before the commit or rollback below.
        DocumentoSalida.Comando = TransaccionDB.cmd
        DocumentoSalida.IDCompania = _IDCompania
        DocumentoSalida.IDBodega = _IDBodega
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        DocumentoSalida.AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, TransaccionDB)

        If DocumentoSalida.Err Then
            TransaccionDB.rollback()
            rslt = DocumentoSalida.ErrorStr
        Else
            TransaccionDB.commit()
            rslt = "1"
        End If

        Return rslt
    End Function

    <WebMethod()> _
    Public Function MuestraDestino() As String


    End Function

End Class
