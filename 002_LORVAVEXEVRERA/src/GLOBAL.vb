''' <summary>
''' Estado global de la librería. El programa anfitrión asigna CONFIG (y CONFIG_CORP) y llama Read() al iniciar.
''' </summary>
Public Module [GLOBAL]
    Public CONFIG As New BusinessLayer.CLS_Config99
    Public CONFIG_CORP As New BusinessLayer.CLS_ConfigCorp
    Public LoadFromDbMinetra As Boolean = False
    Public gUsuario As Classes.CLS_USUARIO
End Module
