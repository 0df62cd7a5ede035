Option Strict On
Option Explicit On

Namespace My.Resources

    ' The texts of frmPromtBeforeOpenRemoteFile, read from Res.resx.
    Friend Module Res

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("NFS_UI.Res", GetType(Res).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property S00092() As String
            Get
                Return ResourceManager.GetString("S00092", Culture)
            End Get
        End Property

        Friend ReadOnly Property S00093() As String
            Get
                Return ResourceManager.GetString("S00093", Culture)
            End Get
        End Property

        Friend ReadOnly Property S00094() As String
            Get
                Return ResourceManager.GetString("S00094", Culture)
            End Get
        End Property

        Friend ReadOnly Property S00095() As String
            Get
                Return ResourceManager.GetString("S00095", Culture)
            End Get
        End Property

        Friend ReadOnly Property S00096() As String
            Get
                Return ResourceManager.GetString("S00096", Culture)
            End Get
        End Property
    End Module
End Namespace
