Option Strict On
Option Explicit On

Partial Public Class ImportExcel

End Class
