' Public fields carrying document search criteria: ids, folder, names, check-in details and a
' begin-end time range.
Namespace SeldaNix
Public Class FindCond
    Public UserId As Integer
    Public DMId As Integer
    Public Folder As String
    Public DocName As String
    Public FileName As String
    Public BeginTime As Date
    Public EndTime As Date
    Public CheckInName As String
    Public CheckInMes As String

End Class
End Namespace
