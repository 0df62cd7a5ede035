' Stand-in for ESCal10, the formula calculator: evaluates an Excel formula whose cell references
' are already replaced by values, through ClosedXML's formula evaluation; and the message
' cipher the site uses for what it hands to and takes from the desktop client.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Public Class Calculator
    Private Shared ReadOnly wb As New XLWorkbook()

    ' Result as text; with baseType 3 (date) a number is read as a date. #date# literals of the
    ' formula go in as date serial numbers; a blank cell, which the site leaves out of the text,
    ' counts 0 beside *, / and ^ (outside text literals) as in the spreadsheet. flag is always
    ' False at the callers.
    Public Function Calculate(ByVal formula As String, ByVal baseType As Short, ByVal flag As Boolean) As String
        formula = Regex.Replace(formula, "#([^#""]+)#", Function(m) If(IsDate(m.Groups(1).Value), CDate(m.Groups(1).Value).ToOADate().ToString(Globalization.CultureInfo.InvariantCulture), m.Value))
        formula = String.Concat(Regex.Split(formula, "(""[^""]*"")").Select(Function(p) If(p.StartsWith(""""), p, Regex.Replace(Regex.Replace(p, "(^|[(,*/^+\-])(\s*)(?=[*/^])", "$1$2 0"), "([*/^])(\s*)(?=$|[),*/^])", "$1$2 0"))))
        Dim v As XLCellValue
        SyncLock wb
            v = wb.Evaluate(formula)
        End SyncLock
        If v.IsNumber AndAlso baseType = 3 Then Return CStr(Date.FromOADate(v.GetNumber()))
        If v.IsNumber Then Return CStr(v.GetNumber())
        If v.IsBoolean Then Return CStr(v.GetBoolean())
        If v.IsDateTime Then Return CStr(v.GetDateTime())
        Return v.ToString()
    End Function

    ' Base64 of the UTF-8 text enciphered (AES) with a key derived from the given key text.
    Public Function EncryptMessage(ByVal message As String, ByVal key As String) As String
        Using a = Cipher(key), t = a.CreateEncryptor()
            Dim b = Encoding.UTF8.GetBytes(message)
            Return Convert.ToBase64String(t.TransformFinalBlock(b, 0, b.Length))
        End Using
    End Function

    Public Function DecryptMessage(ByVal message As String, ByVal key As String) As String
        Using a = Cipher(key), t = a.CreateDecryptor()
            Dim b = Convert.FromBase64String(message)
            Return Encoding.UTF8.GetString(t.TransformFinalBlock(b, 0, b.Length))
        End Using
    End Function

    Private Shared Function Cipher(ByVal key As String) As SymmetricAlgorithm
        Dim a = Aes.Create()
        Dim h = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(key))
        a.Key = h
        a.IV = New MD5CryptoServiceProvider().ComputeHash(h)
        Return a
    End Function
End Class

Public Class CalculatorClass
    Inherits Calculator
End Class

' Why a cell is posted back: bits beside the site's own 1 (formula), 2 (rule) and 4 (chart).
Public Enum CellTypeEnum
    CondtionFmt = 8
    DataVld = 16
End Enum
