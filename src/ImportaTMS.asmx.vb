' Creates a shipment with one detail line and attaches a list of outgoing documents to it through
' a web method. The warehouse and company of the first document set the shipment's folio and its
' configured defaults. AgregaEmbarque adds the header, then the detail, and only after both
' succeed calls IncorporaEmbarque once per document. Every one of those calls uses the single
' transaction object obtained at the start and ends with its own commit or rollback. The caller
' receives "1" or the first error text met.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient

<System.Web.Services.WebService(Namespace:="http://tempuri.org/")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
Public Class ImportaTMS
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function AgregaEmbarque(_ListaDocumentoSalida As List(Of DocumentoSalida_Class), ByVal _observacion As String) As String
        Dim _Embarque As New Embarque_Class()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class()
        Dim _TransaccionDB
        Dim i As Integer
        Dim _mensaje As String

        _mensaje = ""


        _TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")

        ' Index 0 is read without a check, so the list must hold at least one document. Later
        ' documents are linked using the first one's warehouse and company, whatever their own
        ' values.
        _Embarque.IDBodega = _ListaDocumentoSalida(0).IDBodega
        _Embarque.IDCompania = _ListaDocumentoSalida(0).IDCompania

        ' The folio comes from the shipment sequence scoped to this warehouse and company. It then
        ' becomes the key of the detail and of every linked document.
        _Embarque.IDEmbarque = SecuenciaEmbarque(_Embarque.IDBodega, _Embarque.IDCompania)

        _Embarque.IDTipoEmbarque = 1 'SIEMPRE DEFAULT
        _Embarque.FechaSurtido = Now.Date()
        _Embarque.FechaEntrega = Now.Date().AddDays(1)
        _Embarque.Observacion = _observacion
        _Embarque.Agrega()

        If _Embarque.Err = False Then

            _DetalleEmbarque.IDEmbarque = (_Embarque.IDEmbarque)
            _DetalleEmbarque.IDDetalleEmbarque = 1
            _DetalleEmbarque.IDEstadoEmbarque = 1
            _DetalleEmbarque.IDTipoAgrupacion = 1
            _DetalleEmbarque.IDBodega = (_Embarque.IDBodega)

            ' Each detail flag except CargaCamion is read per field name through readValorDefault
            ' for this warehouse and company. CargaCamion is fixed to "NO".
            _DetalleEmbarque.CargaPiso = ConfiguracionDocumentoEmbarque_Class.readValorDefault(_Embarque.IDBodega, _Embarque.IDCompania, 1, "DetalleEmbarque", "CargaPiso")
            _DetalleEmbarque.CargaCamion = "NO"
            _DetalleEmbarque.AplicaSurtidoConsolidado = ConfiguracionDocumentoEmbarque_Class.readValorDefault(_Embarque.IDBodega, _Embarque.IDCompania, 1, "DetalleEmbarque", "AplicaSurtidoConsolidado")
            _DetalleEmbarque.CierraEmbarqueAutomatico = ConfiguracionDocumentoEmbarque_Class.readValorDefault(_Embarque.IDBodega, _Embarque.IDCompania, 1, "DetalleEmbarque", "CierraEmbarqueAutomatico")
            _DetalleEmbarque.MultipleAnden = ConfiguracionDocumentoEmbarque_Class.readValorDefault(_Embarque.IDBodega, _Embarque.IDCompania, 1, "DetalleEmbarque", "MultipleAnden")
            _DetalleEmbarque.LiberaTareasSecuencias = ConfiguracionDocumentoEmbarque_Class.readValorDefault(_Embarque.IDBodega, _Embarque.IDCompania, 1, "DetalleEmbarque", "LiberaTareasSecuencias")
            _DetalleEmbarque.Agrega()

            If _DetalleEmbarque.Err = False Then
                For i = 0 To _ListaDocumentoSalida.Count - 1
                    ' The first error text is kept; the caller gets "1" only when every document
                    ' succeeds.
                    Dim _resultado As String = IncorporaEmbarque(_ListaDocumentoSalida(i).IDDocumentoSalida, _TransaccionDB, _Embarque.IDEmbarque, 1, _Embarque.IDBodega, _Embarque.IDCompania)
                    If _mensaje = "" Or _mensaje = "1" Then
                        _mensaje = _resultado
                    End If
                Next
            Else
                _mensaje = _DetalleEmbarque.ErrorStr
            End If
        Else
            _mensaje = _Embarque.ErrorStr
        End If

        Return _mensaje
    End Function

    Public Function SecuenciaEmbarque(ByVal _IDBodega As String, ByVal _IDCompania As String) As String

        Dim _secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)
        Dim _foliosecuencia As String

        _secuencia.IDBodega = _IDBodega
        _secuencia.IDCompania = _IDCompania

        _foliosecuencia = _secuencia.GeneraSecuencia()

        Return _foliosecuencia
    End Function

    Public Function IncorporaEmbarque(ByVal _IDDocumentoSalida As String, ByVal TransaccionDB As Object, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As String, _
                                                            _IDBodega As String, _IDCompania As String) As String
        Dim _IDDocumento As String
        Dim _DocumentoSalida As New DocumentoSalida_Class()

        ' Handing the transaction's command to the document makes AsignaEmbarque run on the shared
        ' transaction. TransaccionDB is late bound, so cmd, commit and rollback must exist on it
        ' at run time.
        _DocumentoSalida.Comando = TransaccionDB.cmd
        _DocumentoSalida.IDCompania = _IDCompania
        _DocumentoSalida.IDBodega = _IDBodega
        _DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida

        _DocumentoSalida.AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, TransaccionDB)

        ' Each document is committed or rolled back before the loop moves to the next one. A
        ' failure therefore does not reverse documents already committed, and it ends with
        ' ErrorStr as the result instead of "1".
        If _DocumentoSalida.Err = True Then
            TransaccionDB.rollback()
            _IDDocumento = _DocumentoSalida.ErrorStr
        Else
            TransaccionDB.commit()
            _IDDocumento = "1"
        End If

        Return _IDDocumento
    End Function

    <WebMethod()> _
    Public Function MuestraDestino() As String

    End Function

End Class
