Imports Microsoft.VisualBasic
Imports System.Data

Public Class DetalleAsignacionSustituto_Class
    Inherits EntidadGenerica_Class

#Region "Variables y Propiedades"

    Dim _Comando As Object
    Dim _EsTransaccion As Boolean = False
    Dim _IDDocumentoSalidaOriginal As String
    Dim _IDDetalleSalidaOriginal As Long
    Dim _IDSubDetalleSalidaOriginal As Long
    Dim _IDDocumentoSalidaSustituto As String
    Dim _IDDetalleSalidaSustituto As Long
    Dim _IDSubDetalleSalidaSustituto As Long
    Dim _FactorSustitucionA As Integer
    Dim _FactorSustitucionB As Integer

    Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    Property IDDocumentoSalidaOriginal() As String
        Get
            Return _IDDocumentoSalidaOriginal
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalidaOriginal = Value
        End Set
    End Property

    Property IDDetalleSalidaOriginal() As Long
        Get
            Return _IDDetalleSalidaOriginal
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalidaOriginal = Value
        End Set
    End Property

    Property IDSubDetalleSalidaOriginal() As Long
        Get
            Return _IDSubDetalleSalidaOriginal
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalidaOriginal = Value
        End Set
    End Property

    Property IDDocumentoSalidaSustituto() As String
        Get
            Return _IDDocumentoSalidaSustituto
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalidaSustituto = Value
        End Set
    End Property

    Property IDDetalleSalidaSustituto() As Long
        Get
            Return _IDDetalleSalidaSustituto
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalidaSustituto = Value
        End Set
    End Property

    Property IDSubDetalleSalidaSustituto() As Long
        Get
            Return _IDSubDetalleSalidaSustituto
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalidaSustituto = Value
        End Set
    End Property

    Property FactorSustitucionA() As Integer
        Get
            Return _FactorSustitucionA
        End Get
        Set(ByVal Value As Integer)
            _FactorSustitucionA = Value
        End Set
    End Property

    Property FactorSustitucionB() As Integer
        Get
            Return _FactorSustitucionB
        End Get
        Set(ByVal Value As Integer)
            _FactorSustitucionB = Value
        End Set
    End Property

#End Region

    Private Sub _Agrega()
        Dim oDB As Object
        Dim strSql As String

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = " INSERT INTO DetalleAsignacionSustituto(IDDocumentoSalidaOriginal,"
        strSql &= " IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
        strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto,"
        strSql &= " FactorSustitucionA,FactorSustitucionB)"
        strSql &= " VALUES ('"
        strSql &= Replace(IDDocumentoSalidaOriginal, "'", "''") & "',"
        strSql &= IDDetalleSalidaOriginal.ToString & ","
        strSql &= IDSubDetalleSalidaOriginal.ToString & ",'"
        strSql &= Replace(IDDocumentoSalidaSustituto, "'", "''") & "',"
        strSql &= IDDetalleSalidaSustituto.ToString & ","
        strSql &= IDSubDetalleSalidaSustituto.ToString & ","
        strSql &= FactorSustitucionA.ToString & ","
        strSql &= FactorSustitucionB.ToString & ")"

        If _EsTransaccion Then
            oDB.EjecutaDB(strSql, Comando)
        Else
            oDB.EjecutaDB(strSql)
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim oDB As Object
        Dim strSql As String

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = "DELETE FROM DetalleAsignacionSustituto"
        strSql &= " WHERE IDDocumentoSalidaOriginal = '" & Replace(IDDocumentoSalidaOriginal, "'", "''") & "'"
        strSql &= "   AND IDDetalleSalidaOriginal = " & IDDetalleSalidaOriginal.ToString
        strSql &= "   AND IDSubDetalleSalidaOriginal = " & IDSubDetalleSalidaOriginal.ToString
        strSql &= "   AND IDDocumentoSalidaSustituto = '" & Replace(IDDocumentoSalidaSustituto, "'", "''") & "'"
        strSql &= "   AND IDDetalleSalidaSustituto = " & IDDetalleSalidaSustituto.ToString
        strSql &= "   AND IDSubDetalleSalidaSustituto = " & IDSubDetalleSalidaSustituto.ToString

        If _EsTransaccion Then
            oDB.EjecutaDB(strSql, Comando)
        Else
            oDB.EjecutaDB(strSql)
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim oDB As Object
        Dim strSql As String

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = "UPDATE DetalleAsignacionSustituto SET "
        strSql &= " FactorSustitucionA = " & FactorSustitucionA.ToString & ","
        strSql &= " FactorSustitucionB = " & FactorSustitucionB.ToString
        strSql &= " WHERE IDDocumentoSalidaOriginal = '" & Replace(IDDocumentoSalidaOriginal, "'", "''") & "'"
        strSql &= "   AND IDDetalleSalidaOriginal = " & IDDetalleSalidaOriginal.ToString
        strSql &= "   AND IDSubDetalleSalidaOriginal = " & IDSubDetalleSalidaOriginal.ToString
        strSql &= "   AND IDDocumentoSalidaSustituto = '" & Replace(IDDocumentoSalidaSustituto, "'", "''") & "'"
        strSql &= "   AND IDDetalleSalidaSustituto = " & IDDetalleSalidaSustituto.ToString
        strSql &= "   AND IDSubDetalleSalidaSustituto = " & IDSubDetalleSalidaSustituto.ToString

        If _EsTransaccion Then
            oDB.EjecutaDB(strSql, Comando)
        Else
            oDB.EjecutaDB(strSql)
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    Private Function _OrdenSolicitado() As String
        Dim columnas() As String = {"IDDocumentoSalidaOriginal", "IDDetalleSalidaOriginal", "IDSubDetalleSalidaOriginal", _
                                    "IDDocumentoSalidaSustituto", "IDDetalleSalidaSustituto", "IDSubDetalleSalidaSustituto", _
                                    "FactorSustitucionA", "FactorSustitucionB"}
        Dim campo As String = Convert.ToString(CampoOrdena).Trim()
        Dim tipo As String = Convert.ToString(TipoOrdena).Trim().ToUpperInvariant()

        If tipo = "ASC" OrElse tipo = "DESC" Then
            For Each columna As String In columnas
                If String.Equals(columna, campo, StringComparison.OrdinalIgnoreCase) Then
                    Return " ORDER BY " & columna & " " & tipo
                End If
            Next
        End If

        Return " ORDER BY IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal," & _
               " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto"
    End Function

    Private Function _Selecciona() As DataSet
        Dim oDB As Object
        Dim strSql As String
        Dim dts As DataSet

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = " SELECT IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
        strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto,"
        strSql &= " FactorSustitucionA,FactorSustitucionB"
        strSql &= " FROM DetalleAsignacionSustituto"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSql &= " ORDER BY IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
            strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto"
        Else
            strSql &= _OrdenSolicitado()
        End If

        If _EsTransaccion Then
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto", Comando)
        Else
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto")
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dts
    End Function

#Region "Consultas Enumeradas"

    Enum TipoConsulta
        Ninguna = 0
    End Enum

    Private Enum TipoBusqueda
        Ninguna = 0
    End Enum

    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String

    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim oDB As Object
        Dim strSql As String
        Dim dts As DataSet

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto", Comando)
        Else
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto")
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dts
    End Function

#End Region

    Private Function _SeleccionaLlave() As DataSet
        Dim oDB As Object
        Dim strSql As String
        Dim dts As DataSet

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = " SELECT IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
        strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto,"
        strSql &= " FactorSustitucionA,FactorSustitucionB"
        strSql &= " FROM DetalleAsignacionSustituto"
        strSql &= " WHERE IDDocumentoSalidaOriginal = '" & Replace(IDDocumentoSalidaOriginal, "'", "''") & "'"
        strSql &= "   AND IDDetalleSalidaOriginal = " & IDDetalleSalidaOriginal.ToString
        strSql &= "   AND IDSubDetalleSalidaOriginal = " & IDSubDetalleSalidaOriginal.ToString
        strSql &= "   AND IDDocumentoSalidaSustituto = '" & Replace(IDDocumentoSalidaSustituto, "'", "''") & "'"
        strSql &= "   AND IDDetalleSalidaSustituto = " & IDDetalleSalidaSustituto.ToString
        strSql &= "   AND IDSubDetalleSalidaSustituto = " & IDSubDetalleSalidaSustituto.ToString
        If _EsTransaccion Then
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto", Comando)
        Else
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto")
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dts
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim oDB As Object
        Dim strSql As String
        Dim dts As DataSet

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = " SELECT IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
        strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto,"
        strSql &= " FactorSustitucionA,FactorSustitucionB"
        strSql &= " FROM DetalleAsignacionSustituto"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSql &= " ORDER BY IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
            strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto"
        Else
            strSql &= _OrdenSolicitado()
        End If

        If _EsTransaccion Then
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto", Comando)
        Else
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto")
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dts
    End Function

    Private Sub _SeleccionaProceso()
        Dim dts As DataSet
        Dim dtt As DataTable

        dts = _SeleccionaLlave()
        If Not _Err Then
            dtt = dts.Tables(0)
            If dtt.Rows.Count > 0 Then
                IDDocumentoSalidaOriginal = dtt.Rows(0).Item("IDDocumentoSalidaOriginal")
                IDDetalleSalidaOriginal = dtt.Rows(0).Item("IDDetalleSalidaOriginal")
                IDSubDetalleSalidaOriginal = dtt.Rows(0).Item("IDSubDetalleSalidaOriginal")
                IDDocumentoSalidaSustituto = dtt.Rows(0).Item("IDDocumentoSalidaSustituto")
                IDDetalleSalidaSustituto = dtt.Rows(0).Item("IDDetalleSalidaSustituto")
                IDSubDetalleSalidaSustituto = dtt.Rows(0).Item("IDSubDetalleSalidaSustituto")
                FactorSustitucionA = dtt.Rows(0).Item("FactorSustitucionA")
                FactorSustitucionB = dtt.Rows(0).Item("FactorSustitucionB")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleAsignacionSustituto para el "
                _ErrorStr &= " IDDocumentoOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
                _ErrorStr &= " IDDocumentoSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto,"
                _ErrorStr &= IDDocumentoSalidaOriginal & "," & IDDetalleSalidaOriginal.ToString & ","
                _ErrorStr &= IDSubDetalleSalidaOriginal.ToString & ","
                _ErrorStr &= IDDocumentoSalidaSustituto & "," & IDDetalleSalidaSustituto.ToString & ","
                _ErrorStr &= IDSubDetalleSalidaSustituto.ToString & ","
            End If
        End If
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If Not dtt Is Nothing Then
            dtt.Dispose()
            dtt = Nothing
        End If
    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim oDB As Object
        Dim strSql As String
        Dim dts As DataSet

        'PASAMOS A VARIABLE DE TIPO OBJECTO LA VARIABLE GLOBAL QUE CONTROLA EL TIPO DE BASE DE DATOS A UTILIZAR
        oDB = TipoDB("strConnSQL")

        'estructuracion sentenica sql
        strSql = " SELECT IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
        strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto,"
        strSql &= " FactorSustitucionA,FactorSustitucionB"
        strSql &= " FROM DetalleAsignacionSustituto"
        strSql &= " WHERE 1 = 1"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSql &= " ORDER BY IDDocumentoSalidaOriginal,IDDetalleSalidaOriginal,IDSubDetalleSalidaOriginal,"
            strSql &= " IDDocumentoSalidaSustituto,IDDetalleSalidaSustituto,IDSubDetalleSalidaSustituto"
        Else
            strSql &= _OrdenSolicitado()
        End If

        If _EsTransaccion Then
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto", Comando)
        Else
            dts = oDB.SeleccionaDB(strSql, "DetalleAsignacionSustituto")
        End If
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dts
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

    End Function

    Private Sub _Reinicia()
        IDDocumentoSalidaOriginal = Nothing
        IDDetalleSalidaOriginal = Nothing
        IDSubDetalleSalidaOriginal = Nothing
        IDDocumentoSalidaSustituto = Nothing
        IDDetalleSalidaSustituto = Nothing
        IDSubDetalleSalidaSustituto = Nothing
        FactorSustitucionA = Nothing
        FactorSustitucionB = Nothing
    End Sub

#Region "Funciones y Procedimientos Publicos"

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

#Region "Consultas Enumeradas"

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

#End Region

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDDocumentoSalida", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub
#End Region

End Class
