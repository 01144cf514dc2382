Namespace DataAccess

    ''' <summary>
    ''' DataHelper - un contenedor de las operaciones más comunes con la base
    ''' de datos.
    ''' </summary>
    Public Class DataHelper
        Inherits SqlHelper
    End Class

End Namespace
