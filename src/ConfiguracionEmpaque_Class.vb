''' ----------------------------------------------------------------
''' Class	: ConfiguracionEmpaque_Class
''' ----------------------------------------------------------------
''' <summary>
''' Clase publicamente custominzable de Entidad Generica_Class
''' </summary>
''' <remarks>Personalizar esta clase</remarks>
Public Class ConfiguracionEmpaque_Class
    Inherits EntidadGenerica_Class

#Region "Constructores"
#End Region

#Region "Propiedades Y Variables"
#End Region

#Region "Subrutinas"
#End Region

#Region "Funciones"
#End Region

End Class
