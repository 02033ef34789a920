' Stand-in for the TMS web service ActualizaBitacora (HOSTS.md H5), served by the site itself at
' /LORSANIX/stubs/ActualizaBitacora.asmx (setting LORSANIX_TMS_ActualizaBitacora).
' Only the 8 operations the program calls. It keeps what it is sent in one XML file (DataSet "TMS",
' all values as text; default /tmp/lorsanix/tms/tms.xml, environment LORSANIX_TMS_STORE overrides):
'   Documentos, Detalles            <- AgregaDocumentos, ActualizaDetalleDocumento
'   Bitacora                        <- GenerarBitacora
'   Destinatarios, ClientesDestino  <- AgregaDestino
' and answers the read-back calls from it. The billing scheme of each sending company is the TMS's
' own data, which nothing in the program sends; it is read from table Esquema of the same file:
'   <TMS><Esquema><IDClienteRemitente>1</IDClienteRemitente><IDEsquema>1</IDEsquema>
'        <IDUnidadVenta>1</IDUnidadVenta><InOut>0</InOut><Tarifa>10</Tarifa></Esquema></TMS>
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Web.Services
Imports System.Xml

Namespace StubTms

    <WebService([Namespace]:="http://tempuri.org/"), WebServiceBinding(Name:="ActualizaBitacoraSoap", [Namespace]:="http://tempuri.org/")>
    Public Class ActualizaBitacora
        Inherits WebService

        Private Shared ReadOnly Candado As New Object

        ''' <summary>Esquema rows of the company (IDEsquema, IDUnidadVenta); Nothing when it has none.</summary>
        <WebMethod()>
        Public Function RegresaEsquemaFacturacion(ByVal _IDClienteRemitente As String) As DataSet
            SyncLock Candado
                Dim filas As DataRow() = Filas_(Carga(), "Esquema", "IDClienteRemitente", _IDClienteRemitente)
                If filas.Length = 0 Then Return Nothing
                Dim ds As New DataSet
                Dim t As DataTable = ds.Tables.Add("Esquema")
                t.Columns.Add("IDEsquema", GetType(Integer))
                t.Columns.Add("IDUnidadVenta", GetType(Integer))
                For Each f As DataRow In filas
                    t.Rows.Add(CInt(Num(f, "IDEsquema")), CInt(Num(f, "IDUnidadVenta")))
                Next
                Return ds
            End SyncLock
        End Function

        ''' <summary>IDLocalidad of the destinatario sent by AgregaDestino ("0" when unknown).</summary>
        <WebMethod()>
        Public Function RegresaLocalidad(ByVal _IDDestinatario As String) As String
            SyncLock Candado
                Dim filas As DataRow() = Filas_(Carga(), "Destinatarios", "IDDestinatario", _IDDestinatario)
                Return CInt(If(filas.Length = 0, 0, Num(filas(0), "IDLocalidad"))).ToString(CultureInfo.InvariantCulture)
            End SyncLock
        End Function

        ''' <summary>In/out charge of the company's billing scheme ("0" when it has none).</summary>
        <WebMethod()>
        Public Function regresaInOut(ByVal IDClienteRemitente As String) As String
            SyncLock Candado
                Dim filas As DataRow() = Filas_(Carga(), "Esquema", "IDClienteRemitente", IDClienteRemitente)
                Return If(filas.Length = 0, 0, Num(filas(0), "InOut")).ToString(CultureInfo.InvariantCulture)
            End SyncLock
        End Function

        ''' <summary>Amount of the last document of the list: its cantidadReal times the Tarifa of its
        ''' company's scheme EsquemaFacturacion (0 when the scheme is unknown).</summary>
        <WebMethod()>
        Public Function calculaMontoFacturar(ByRef _listaDoc As Documento_Class()) As Double
            If _listaDoc Is Nothing OrElse _listaDoc.Length = 0 Then Return 0
            Dim doc As Documento_Class = _listaDoc(_listaDoc.Length - 1)
            SyncLock Candado
                For Each f As DataRow In Filas_(Carga(), "Esquema", "IDClienteRemitente", doc.IDClienteRemitente)
                    If Num(f, "IDEsquema") = doc.EsquemaFacturacion Then
                        doc.totalFacturar = doc.cantidadReal * Num(f, "Tarifa")
                        Return doc.totalFacturar
                    End If
                Next
            End SyncLock
            Return 0
        End Function

        ''' <summary>Stores the documents and their details (same Documento of the same company
        ''' replaces the stored one); gives each its TMS IDDocumento. "1" = stored.</summary>
        <WebMethod()>
        Public Function AgregaDocumentos(ByRef _ListaDocumentos As Documento_Class(), ByRef _IDDocumento As String) As String
            If _ListaDocumentos Is Nothing OrElse _ListaDocumentos.Length = 0 Then Return "No se recibieron documentos"
            SyncLock Candado
                Dim ds As DataSet = Carga()
                For Each doc As Documento_Class In _ListaDocumentos
                    Dim previo As DataRow = Fila(ds, "Documentos", doc)
                    If previo Is Nothing Then
                        Dim ultimo As Double = 0
                        For Each f As DataRow In Tabla(ds, "Documentos").Rows
                            ultimo = Math.Max(ultimo, Num(f, "IDDocumento"))
                        Next
                        doc.IDDocumento = CInt(ultimo) + 1
                    Else
                        doc.IDDocumento = CInt(Num(previo, "IDDocumento"))
                        For Each f As DataRow In Filas_(ds, "Detalles", "IDDocumento", doc.IDDocumento.ToString())
                            f.Delete()
                        Next
                    End If
                    Pon(ds, "Documentos", doc, previo)
                    If doc.DetalleDocumento IsNot Nothing Then
                        For Each det As DetalleDocumento_Class In doc.DetalleDocumento
                            det.IDDocumento = doc.IDDocumento
                            If String.IsNullOrEmpty(det.Documento) Then det.Documento = doc.Documento
                            Pon(ds, "Detalles", det, Nothing)
                        Next
                    End If
                    _IDDocumento = doc.IDDocumento.ToString()
                Next
                Guarda(ds)
            End SyncLock
            Return "1"
        End Function

        ''' <summary>Adds one Bitacora row per document for the shipment _IDDocumento; the documents
        ''' must have been stored by AgregaDocumentos. "1" = done.</summary>
        <WebMethod()>
        Public Function GenerarBitacora(ByVal _ListaDocumento As Documento_Class(), ByVal _IDDocumento As String) As String
            If _ListaDocumento Is Nothing OrElse _ListaDocumento.Length = 0 Then Return "No se recibieron documentos"
            SyncLock Candado
                Dim ds As DataSet = Carga()
                Dim bitacora As DataTable = Tabla(ds, "Bitacora", "IDBitacora", "IDDocumentoSalida", "IDDocumento", "Documento", "IDClienteRemitente", "Fecha")
                For Each doc As Documento_Class In _ListaDocumento
                    Dim f As DataRow = Fila(ds, "Documentos", doc)
                    If f Is Nothing Then Return "El documento " & doc.Documento & " no existe en TMS"
                    bitacora.Rows.Add((bitacora.Rows.Count + 1).ToString(), _IDDocumento, f("IDDocumento"), doc.Documento, doc.IDClienteRemitente, XmlConvert.ToString(Date.Now, XmlDateTimeSerializationMode.Local))
                Next
                Guarda(ds)
            End SyncLock
            Return "1"
        End Function

        ''' <summary>Stores the destinatarios and their clientes destino. False when none came.</summary>
        <WebMethod()>
        Public Function AgregaDestino(ByVal _listaDestino As Destinatario_Class()) As Boolean
            If _listaDestino Is Nothing OrElse _listaDestino.Length = 0 Then Return False
            SyncLock Candado
                Dim ds As DataSet = Carga()
                For Each d As Destinatario_Class In _listaDestino
                    Dim filas As DataRow() = Filas_(ds, "Destinatarios", "IDDestinatario", d.IDDestinatario)
                    Pon(ds, "Destinatarios", d, If(filas.Length = 0, Nothing, filas(0)))
                    If d.ListaClienteDestino IsNot Nothing Then
                        For Each c As ClienteDestino_Class In d.ListaClienteDestino
                            filas = Filas_(ds, "ClientesDestino", "IDClienteDestino", c.IDClienteDestino)
                            Pon(ds, "ClientesDestino", c, If(filas.Length = 0, Nothing, filas(0)))
                        Next
                    End If
                Next
                Guarda(ds)
            End SyncLock
            Return True
        End Function

        ''' <summary>Sets CantidadReal and VolumenM3 of the stored detail (Documento, IDDetalleDocumento);
        ''' a detail not stored yet is added as sent.</summary>
        <WebMethod()>
        Public Sub ActualizaDetalleDocumento(ByVal _listaDetalle As DetalleDocumento_Class())
            If _listaDetalle Is Nothing Then Return
            SyncLock Candado
                Dim ds As DataSet = Carga()
                For Each det As DetalleDocumento_Class In _listaDetalle
                    Dim previo As DataRow = Nothing
                    For Each f As DataRow In Filas_(ds, "Detalles", "Documento", det.Documento)
                        If Num(f, "IDDetalleDocumento") = det.IDDetalleDocumento Then previo = f
                    Next
                    If previo Is Nothing Then
                        Pon(ds, "Detalles", det, Nothing)
                    Else
                        previo("CantidadReal") = Texto(det.CantidadReal)
                        previo("VolumenM3") = Texto(det.VolumenM3)
                    End If
                Next
                Guarda(ds)
            End SyncLock
        End Sub

        ' --- the store ---

        Private Shared Function Ruta() As String
            Dim r As String = Environment.GetEnvironmentVariable("LORSANIX_TMS_STORE")
            Return If(String.IsNullOrEmpty(r), "/tmp/lorsanix/tms/tms.xml", r)
        End Function

        Private Shared Function Carga() As DataSet
            Dim ds As New DataSet("TMS")
            If File.Exists(Ruta()) Then ds.ReadXml(Ruta())
            Return ds
        End Function

        Private Shared Sub Guarda(ByVal ds As DataSet)
            ds.AcceptChanges()
            Directory.CreateDirectory(Path.GetDirectoryName(Ruta()))
            ds.WriteXml(Ruta())
        End Sub

        ''' <summary>The table, created if missing, with at least the given (text) columns.</summary>
        Private Shared Function Tabla(ByVal ds As DataSet, ByVal nombre As String, ByVal ParamArray columnas As String()) As DataTable
            If Not ds.Tables.Contains(nombre) Then ds.Tables.Add(nombre)
            Dim t As DataTable = ds.Tables(nombre)
            For Each c As String In columnas
                If Not t.Columns.Contains(c) Then t.Columns.Add(c, GetType(String))
            Next
            Return t
        End Function

        Private Shared Function Filas_(ByVal ds As DataSet, ByVal tabla_ As String, ByVal columna As String, ByVal valor As String) As DataRow()
            Dim lista As New List(Of DataRow)
            For Each f As DataRow In Tabla(ds, tabla_, columna).Rows
                If f.RowState <> DataRowState.Deleted AndAlso String.Equals(f(columna).ToString(), If(valor, ""), StringComparison.OrdinalIgnoreCase) Then lista.Add(f)
            Next
            Return lista.ToArray()
        End Function

        ''' <summary>The stored document with the same Documento of the same company.</summary>
        Private Shared Function Fila(ByVal ds As DataSet, ByVal tabla_ As String, ByVal doc As Documento_Class) As DataRow
            For Each f As DataRow In Filas_(ds, tabla_, "Documento", doc.Documento)
                If String.Equals(f("IDClienteRemitente").ToString(), If(doc.IDClienteRemitente, "")) Then Return f
            Next
            Return Nothing
        End Function

        ''' <summary>Writes the simple fields of obj into fila (a new row when Nothing).</summary>
        Private Shared Sub Pon(ByVal ds As DataSet, ByVal tabla_ As String, ByVal obj As Object, ByVal fila_ As DataRow)
            Dim t As DataTable = Tabla(ds, tabla_)
            If fila_ Is Nothing Then
                fila_ = t.NewRow()
                t.Rows.Add(fila_)
            End If
            For Each campo As FieldInfo In obj.GetType().GetFields()
                If campo.FieldType.IsArray Then Continue For
                Tabla(ds, tabla_, campo.Name)
                fila_(campo.Name) = Texto(campo.GetValue(obj))
            Next
        End Sub

        Private Shared Function Texto(ByVal valor As Object) As String
            If valor Is Nothing Then Return ""
            If TypeOf valor Is Date Then Return XmlConvert.ToString(CDate(valor), XmlDateTimeSerializationMode.RoundtripKind)
            Return Convert.ToString(valor, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Num(ByVal f As DataRow, ByVal columna As String) As Double
            Dim d As Double
            If f.Table.Columns.Contains(columna) Then Double.TryParse(f(columna).ToString(), NumberStyles.Any, CultureInfo.InvariantCulture, d)
            Return d
        End Function

    End Class

End Namespace
