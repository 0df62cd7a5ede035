' Declares one read-only key property of type Object.
Imports System.ComponentModel

Namespace i
Friend Interface IKeyed

    ReadOnly Property key As Object

End Interface
End Namespace
