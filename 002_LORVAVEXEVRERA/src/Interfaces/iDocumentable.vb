' Contract for objects exposing documentation metadata: a documentation URL, author and
' last-modifier names, a description, and creation and modification timestamps.
Namespace Interfaces
    Public Interface iDocumentable
        Property UrlDocumentation() As String
        Property ProgramadorAutor() As String
        Property FechaCreacionFormulario() As DateTime
        Property DescripcionFormulario() As String
        Property ProgramadorUltimaModificacion() As String
        Property FechaModificacionFormulario() As DateTime
    End Interface
End Namespace
