' Wraps native entry points and adds one-shot guard routines plus two string helpers. A separate
' Shared flag gates each of LockedMe, SecondMe and UnLockedMe, so each body runs at most once per
' process. UnLockedMe finds the loaded module whose file is this assembly. It passes that path and
' the module's base address to FwGuard32, falls back to FwGuard64 on DllNotFoundException, and
' shows a message and exits when neither loads. DecodeString turns Base64 into UTF-16 text and is
' used elsewhere to build strings at run time; InvertChars flips each character's low byte.
Imports System.Windows.Forms
Namespace A1mmtswOoWDla
Friend Class Protection
    ''' <summary>
    ''' The native calls take the assembly path and its module base address narrowed to a 32-bit
    ''' Integer. UnLockedMe tries FwGuard32 first and calls FwGuard64 only when loading the library
    ''' for FwGuard32 throws DllNotFoundException.
    ''' </summary>
    Public Declare Function FwGuard64 Lib "SeldaNix_nat.dll" (ByVal fileName As String, ByVal baseAddress As Integer) As Boolean
    Public Declare Function FwGuard32 Lib "SeldaNix_nat.dll" (ByVal fileName As String, ByVal baseAddress As Integer) As Boolean
    Public Declare Sub LockMe Lib "SeldaNix_nat.dll" (ByVal fileName As String)

    ''' <summary>
    ''' The flags in this class are set before the guarded work runs, so a call that throws is never
    ''' retried.
    ''' </summary>
    Private Shared isSecondShown As Boolean = False
    Private Shared isLocked As Boolean = False

    Friend Shared Sub ProtectedMeM(ByVal value As Boolean)
    End Sub


    Friend Shared Sub LockedMe()
        If Not isLocked Then
            isLocked = True
            ' The native routine receives the full path of the file this assembly was loaded from.
            LockMe(GetType(Protection).Assembly.Location)
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the low byte of each character and maps it to 255 minus that byte, so 'A' (65)
    ''' becomes ChrW(190). Characters above 255 lose their high byte, which means only text in the
    ''' 0–255 range comes back unchanged when the function is applied twice.
    ''' </summary>
    Friend Shared Function InvertChars(ByVal value As String) As String
        Dim result As String = ""
        Dim index As Integer
        For index = 0 To value.Length - 1
            result = result & ChrW(255 - (AscW(value(index)) And &HFF))
        Next
        Return result
    End Function

    Friend Shared Function DecodeString(ByVal value As String) As String
        ' The input must be valid Base64, or FromBase64String throws FormatException. The bytes
        ' are read as UTF-16 little-endian, two bytes per character.
        Dim data As Byte() = System.Convert.FromBase64String(value)
        Dim text As String = System.Text.Encoding.Unicode.GetString(data, 0, data.Length)
        Return text
    End Function

    Friend Shared Sub SecondMe()
        If Not isSecondShown Then
            isSecondShown = True
            Try
                MessageBox.Show("", "Lock System")
            Catch
            End Try
        End If
    End Sub

    Private Shared isUnlocked As Boolean = False
    Friend Shared Sub UnLockedMe()
        If Not isUnlocked Then
            isUnlocked = True
            Dim strFile As [String] = GetType(Protection).Assembly.Location.ToString()
            Dim nOffset As Integer = 0
            Dim Dep As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
            Dim mcounts As Integer
            ' Compares each module's file name with the assembly location exactly, so case must
            ' match. Exit For stops at the first match, and when nothing matches no native call is
            ' made.
            For mcounts = 0 To Dep.Modules.Count - 1
                Try
                    If (Dep.Modules(mcounts).FileName.ToString() = strFile.ToString()) Then
                        nOffset = Dep.Modules(mcounts).BaseAddress.ToInt32()
                        Dim des1 As Boolean
                        Try
                            des1 = FwGuard32(strFile, nOffset)
                        Catch ex1 As DllNotFoundException
                            Dim des2 As Boolean
                            Try
                                des2 = FwGuard64(strFile, nOffset)
                            Catch ex2 As DllNotFoundException
                                Try
                                    MessageBox.Show("Can't find native library!  Please install the  native library to your local directory or to your system(32) directory.", "'SeldaNix_nat.dll' not found!")
                                    Application.[Exit]()
                                    Application.DoEvents()
                                Catch
                                End Try
                            End Try
                        End Try
                        Exit For
                    End If
                Catch ex As DllNotFoundException
                End Try
            Next
        End If
    End Sub

End Class
End Namespace
