Namespace My.Resources

    <System.Diagnostics.DebuggerNonUserCode()> _
    <System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")> _
    Friend Class res

        Private Shared resourceMan As System.Resources.ResourceManager

        Private Shared resourceCulture As System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As System.Resources.ResourceManager = New System.Resources.ResourceManager("Ocx11.res", GetType(res).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property R1() As String
            Get
                Return ResourceManager.GetString("R1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R10() As String
            Get
                Return ResourceManager.GetString("R10", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R11() As String
            Get
                Return ResourceManager.GetString("R11", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R12() As String
            Get
                Return ResourceManager.GetString("R12", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R13() As String
            Get
                Return ResourceManager.GetString("R13", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R14() As String
            Get
                Return ResourceManager.GetString("R14", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R15() As String
            Get
                Return ResourceManager.GetString("R15", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R16() As String
            Get
                Return ResourceManager.GetString("R16", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R17() As String
            Get
                Return ResourceManager.GetString("R17", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R18() As String
            Get
                Return ResourceManager.GetString("R18", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R2() As String
            Get
                Return ResourceManager.GetString("R2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R20() As String
            Get
                Return ResourceManager.GetString("R20", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R21() As String
            Get
                Return ResourceManager.GetString("R21", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R22() As String
            Get
                Return ResourceManager.GetString("R22", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R23() As String
            Get
                Return ResourceManager.GetString("R23", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R24() As String
            Get
                Return ResourceManager.GetString("R24", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R25() As String
            Get
                Return ResourceManager.GetString("R25", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R26() As String
            Get
                Return ResourceManager.GetString("R26", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R27() As String
            Get
                Return ResourceManager.GetString("R27", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R28() As String
            Get
                Return ResourceManager.GetString("R28", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R29() As String
            Get
                Return ResourceManager.GetString("R29", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R3() As String
            Get
                Return ResourceManager.GetString("R3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R30() As String
            Get
                Return ResourceManager.GetString("R30", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R31() As String
            Get
                Return ResourceManager.GetString("R31", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R32() As String
            Get
                Return ResourceManager.GetString("R32", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R33() As String
            Get
                Return ResourceManager.GetString("R33", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R34() As String
            Get
                Return ResourceManager.GetString("R34", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R35() As String
            Get
                Return ResourceManager.GetString("R35", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R36() As String
            Get
                Return ResourceManager.GetString("R36", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R37() As String
            Get
                Return ResourceManager.GetString("R37", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R38() As String
            Get
                Return ResourceManager.GetString("R38", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R39() As String
            Get
                Return ResourceManager.GetString("R39", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R4() As String
            Get
                Return ResourceManager.GetString("R4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40() As String
            Get
                Return ResourceManager.GetString("R40", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40500() As String
            Get
                Return ResourceManager.GetString("R40500", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40501() As String
            Get
                Return ResourceManager.GetString("R40501", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40502() As String
            Get
                Return ResourceManager.GetString("R40502", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40503() As String
            Get
                Return ResourceManager.GetString("R40503", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40504() As String
            Get
                Return ResourceManager.GetString("R40504", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40505() As String
            Get
                Return ResourceManager.GetString("R40505", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40506() As String
            Get
                Return ResourceManager.GetString("R40506", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40507() As String
            Get
                Return ResourceManager.GetString("R40507", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40508() As String
            Get
                Return ResourceManager.GetString("R40508", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40509() As String
            Get
                Return ResourceManager.GetString("R40509", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40510() As String
            Get
                Return ResourceManager.GetString("R40510", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40511() As String
            Get
                Return ResourceManager.GetString("R40511", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40512() As String
            Get
                Return ResourceManager.GetString("R40512", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40513() As String
            Get
                Return ResourceManager.GetString("R40513", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40514() As String
            Get
                Return ResourceManager.GetString("R40514", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40515() As String
            Get
                Return ResourceManager.GetString("R40515", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40516() As String
            Get
                Return ResourceManager.GetString("R40516", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40517() As String
            Get
                Return ResourceManager.GetString("R40517", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R40518() As String
            Get
                Return ResourceManager.GetString("R40518", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R41() As String
            Get
                Return ResourceManager.GetString("R41", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R42() As String
            Get
                Return ResourceManager.GetString("R42", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R43() As String
            Get
                Return ResourceManager.GetString("R43", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R44() As String
            Get
                Return ResourceManager.GetString("R44", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R45() As String
            Get
                Return ResourceManager.GetString("R45", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R46() As String
            Get
                Return ResourceManager.GetString("R46", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R47() As String
            Get
                Return ResourceManager.GetString("R47", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R48() As String
            Get
                Return ResourceManager.GetString("R48", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R49() As String
            Get
                Return ResourceManager.GetString("R49", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R5() As String
            Get
                Return ResourceManager.GetString("R5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R50() As String
            Get
                Return ResourceManager.GetString("R50", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R51() As String
            Get
                Return ResourceManager.GetString("R51", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R52() As String
            Get
                Return ResourceManager.GetString("R52", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R53() As String
            Get
                Return ResourceManager.GetString("R53", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R54() As String
            Get
                Return ResourceManager.GetString("R54", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R55() As String
            Get
                Return ResourceManager.GetString("R55", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R56() As String
            Get
                Return ResourceManager.GetString("R56", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R57() As String
            Get
                Return ResourceManager.GetString("R57", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R58() As String
            Get
                Return ResourceManager.GetString("R58", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R6() As String
            Get
                Return ResourceManager.GetString("R6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R7() As String
            Get
                Return ResourceManager.GetString("R7", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R8() As String
            Get
                Return ResourceManager.GetString("R8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R8302() As String
            Get
                Return ResourceManager.GetString("R8302", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R9() As String
            Get
                Return ResourceManager.GetString("R9", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R98() As String
            Get
                Return ResourceManager.GetString("R98", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property R99() As String
            Get
                Return ResourceManager.GetString("R99", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
