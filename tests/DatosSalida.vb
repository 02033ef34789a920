' Rows the shipment, picking and packing tests share (their own ids), in the form the program reads them.
Public Module DatosSalida

    ' Box P & "EE" & N of shipment P & "EMB" & N (detail 1, state 5, no truck loading) in warehouse 1,
    ' company 1, weighing Peso (a number, or NULL): its picking row in state Estado at dock 1 holds 6 of
    ' product P & "P" & N (pallet P & "C" & N) for line 1 of document P & "DS" & N, destination P & "D" & N.
    Public Function CajaEmpacada(ByVal P As String, ByVal N As Integer, ByVal Estado As Integer, ByVal Peso As String) As String
        Return Claves("Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, Peso, CantidadEmpaque) Values ('{P}EE{N}', 1, '{P}EMB{N}', " & Peso & ", 1);" &
            " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, EtiquetaEmpaque, IDConjunto)" &
            " Values ('{P}DS{N}', 1, 0, '2024-03-05 10:00:00', 1, '{P}P{N}', '{P}EMB{N}', 1, 1, 1, 6, " & Estado & ", '{P}EE{N}', " & If(Estado = 2, "NULL", "'{P}EE{N}'") & ", '{P}C{N}');" &
            " Insert Into Conjunto (IDConjunto, IDBodega, IDCompania, IDProducto, Cantidad, UnidadXCaja, IDTipoContenedor) Values ('{P}C{N}', 1, 1, '{P}P{N}', 6, 6, 1);" &
            " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega, IDAnden, CargaCamion) Values ('{P}EMB{N}', 1, 5, 1, 1, 'NO');" &
            " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('{P}DS{N}', 1, 1, 1, '{P}D{N}');" &
            " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('{P}D{N}', 1, 'Tienda {P}');" &
            " Insert Into TipoProducto (IDTipoProducto, IDClaseTipoProducto, Nombre) Values ({N}, 1, 'Tipo {P}'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values ({N}, 'Linea {P}');" &
            " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('{N}', 'PZA', 'PZA', 1, 1);" &
            " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values ({N}, 1, 'Almacenaje {P}');" &
            " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values ({N}, 30, 60);" &
            " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, EAN13, SeEmpaca, Etiqueta, ProductoActivo)" &
            " Values (1, '{P}P{N}', {N}, {N}, '{N}', {N}, {N}, 1, 'Libro {P}', '75000000{N}', 'SI', 'NO', 'ACTIVO')", P, N)
    End Function

    ' Removes the rows of CajaEmpacada(P, N) and the transactions on its pallet.
    Public Function BorraCajaEmpacada(ByVal P As String, ByVal N As Integer) As String
        Return Claves("Delete From EtiquetaEmpaque Where EtiquetaEmpaque = '{P}EE{N}'; Delete From RegistroSurtido Where IDEmbarque = '{P}EMB{N}';" &
            " Delete From Conjunto Where IDConjunto = '{P}C{N}'; Delete From TransConjunto Where IDConjunto = '{P}C{N}';" &
            " Delete From HistEtiquetaEmpaque Where EtiquetaEmpaque = '{P}EE{N}';" &
            " Delete From DetalleEmbarque Where IDEmbarque = '{P}EMB{N}'; Delete From DocumentoSalida Where IDDocumentoSalida = '{P}DS{N}';" &
            " Delete From Destino Where IDDestino = '{P}D{N}'; Delete From Producto Where IDCompania = 1 And IDProducto = '{P}P{N}';" &
            " Delete From TipoProducto Where IDTipoProducto = {N}; Delete From LineaVenta Where IDLineaVenta = {N}; Delete From UnidadProducto Where IDUnidadProducto = '{N}';" &
            " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = {N}; Delete From Caducidad Where IDCaducidad = {N}", P, N)
    End Function

    Private Function Claves(ByVal Sql As String, ByVal P As String, ByVal N As Integer) As String
        Return Sql.Replace("{P}", P).Replace("{N}", CStr(N))
    End Function
End Module
