''' <summary>
''' A read-only error contract in which an errNumber of zero means success.
''' </summary>
Public Interface ICesError
	ReadOnly Property errNumber As Integer

	ReadOnly Property errDescription As String

	ReadOnly Property source As String

	Function ToString() As String

	Function IsOk() As Boolean

	Function HasError() As Boolean
End Interface
