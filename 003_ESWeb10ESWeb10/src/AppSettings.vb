''' <summary>
''' Reports true when the SupportLoginWithFp setting reads anything other than "0".
''' </summary>
Public Class AppSettings
  Public Shared Function SupportLoginWithFp() As Boolean
    Return publicCls.GetSettings("SupportLoginWithFp", "0") <> "0"
  End Function
End Class
