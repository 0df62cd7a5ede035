Namespace Interop
''' <summary>
''' An object a baseline can be taken from, known by its key.
''' </summary>
Public Interface IBaseLineSource
    ReadOnly Property key As Object
End Interface
End Namespace
