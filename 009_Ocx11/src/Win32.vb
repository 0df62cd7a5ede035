' MyTree's leaf-only mode: the tree-view item messages of the Windows API (user32). Mono takes the
' call without effect, so under Mono the parent nodes keep their check boxes.
Imports System.Runtime.InteropServices

Public Class Win32
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure TVITEMEX
        Public mask As Integer
        Public hItem As IntPtr
        Public state As Integer
        Public stateMask As Integer
        Public pszText As IntPtr
        Public cchTextMax As Integer
        Public iImage As Integer
        Public iSelectedImage As Integer
        Public cChildren As Integer
        Public lParam As IntPtr
        Public iIntegral As Integer
    End Structure

    Public Declare Auto Function SendMessage Lib "user32" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As TVITEMEX) As Integer

    ''' <summary>The state-image bits of an item's state: index 0 shows no check box.</summary>
    Public Shared Function IndexToStateIndexMask(ByVal index As Integer) As Integer
        Return index << 12
    End Function
End Class
