Imports ESWeb10.ESWeb10
Namespace Global.ESWeb10.Resources
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class res

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ESWeb10.res", GetType(res).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property S00000001() As String
            Get
                Return ResourceManager.GetString("S00000001", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00000002() As String
            Get
                Return ResourceManager.GetString("S00000002", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00001() As String
            Get
                Return ResourceManager.GetString("S00001", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00002() As String
            Get
                Return ResourceManager.GetString("S00002", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00003() As String
            Get
                Return ResourceManager.GetString("S00003", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00004() As String
            Get
                Return ResourceManager.GetString("S00004", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00005() As String
            Get
                Return ResourceManager.GetString("S00005", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00006() As String
            Get
                Return ResourceManager.GetString("S00006", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00007() As String
            Get
                Return ResourceManager.GetString("S00007", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00008() As String
            Get
                Return ResourceManager.GetString("S00008", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00009() As String
            Get
                Return ResourceManager.GetString("S00009", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00010() As String
            Get
                Return ResourceManager.GetString("S00010", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00011() As String
            Get
                Return ResourceManager.GetString("S00011", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00012() As String
            Get
                Return ResourceManager.GetString("S00012", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00013() As String
            Get
                Return ResourceManager.GetString("S00013", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00014() As String
            Get
                Return ResourceManager.GetString("S00014", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00015() As String
            Get
                Return ResourceManager.GetString("S00015", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00016() As String
            Get
                Return ResourceManager.GetString("S00016", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00017() As String
            Get
                Return ResourceManager.GetString("S00017", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00018() As String
            Get
                Return ResourceManager.GetString("S00018", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00019() As String
            Get
                Return ResourceManager.GetString("S00019", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00020() As String
            Get
                Return ResourceManager.GetString("S00020", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00021() As String
            Get
                Return ResourceManager.GetString("S00021", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00022() As String
            Get
                Return ResourceManager.GetString("S00022", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00023() As String
            Get
                Return ResourceManager.GetString("S00023", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00024() As String
            Get
                Return ResourceManager.GetString("S00024", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00025() As String
            Get
                Return ResourceManager.GetString("S00025", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00026() As String
            Get
                Return ResourceManager.GetString("S00026", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00027() As String
            Get
                Return ResourceManager.GetString("S00027", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00028() As String
            Get
                Return ResourceManager.GetString("S00028", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00029() As String
            Get
                Return ResourceManager.GetString("S00029", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00030() As String
            Get
                Return ResourceManager.GetString("S00030", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00031() As String
            Get
                Return ResourceManager.GetString("S00031", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00032() As String
            Get
                Return ResourceManager.GetString("S00032", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00033() As String
            Get
                Return ResourceManager.GetString("S00033", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00034() As String
            Get
                Return ResourceManager.GetString("S00034", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00035() As String
            Get
                Return ResourceManager.GetString("S00035", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00036() As String
            Get
                Return ResourceManager.GetString("S00036", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00037() As String
            Get
                Return ResourceManager.GetString("S00037", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00038() As String
            Get
                Return ResourceManager.GetString("S00038", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00039() As String
            Get
                Return ResourceManager.GetString("S00039", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00040() As String
            Get
                Return ResourceManager.GetString("S00040", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00041() As String
            Get
                Return ResourceManager.GetString("S00041", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00044() As String
            Get
                Return ResourceManager.GetString("S00044", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00045() As String
            Get
                Return ResourceManager.GetString("S00045", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00046() As String
            Get
                Return ResourceManager.GetString("S00046", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00047() As String
            Get
                Return ResourceManager.GetString("S00047", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00048() As String
            Get
                Return ResourceManager.GetString("S00048", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00049() As String
            Get
                Return ResourceManager.GetString("S00049", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00050() As String
            Get
                Return ResourceManager.GetString("S00050", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00051() As String
            Get
                Return ResourceManager.GetString("S00051", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00052() As String
            Get
                Return ResourceManager.GetString("S00052", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00053() As String
            Get
                Return ResourceManager.GetString("S00053", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00054() As String
            Get
                Return ResourceManager.GetString("S00054", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00055() As String
            Get
                Return ResourceManager.GetString("S00055", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00056() As String
            Get
                Return ResourceManager.GetString("S00056", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00057() As String
            Get
                Return ResourceManager.GetString("S00057", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00058() As String
            Get
                Return ResourceManager.GetString("S00058", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00059() As String
            Get
                Return ResourceManager.GetString("S00059", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00060() As String
            Get
                Return ResourceManager.GetString("S00060", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00061() As String
            Get
                Return ResourceManager.GetString("S00061", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00062() As String
            Get
                Return ResourceManager.GetString("S00062", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00063() As String
            Get
                Return ResourceManager.GetString("S00063", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00064() As String
            Get
                Return ResourceManager.GetString("S00064", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00065() As String
            Get
                Return ResourceManager.GetString("S00065", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00066() As String
            Get
                Return ResourceManager.GetString("S00066", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00067() As String
            Get
                Return ResourceManager.GetString("S00067", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00068() As String
            Get
                Return ResourceManager.GetString("S00068", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00069() As String
            Get
                Return ResourceManager.GetString("S00069", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00070() As String
            Get
                Return ResourceManager.GetString("S00070", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00071() As String
            Get
                Return ResourceManager.GetString("S00071", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00072() As String
            Get
                Return ResourceManager.GetString("S00072", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00073() As String
            Get
                Return ResourceManager.GetString("S00073", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00074() As String
            Get
                Return ResourceManager.GetString("S00074", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00075() As String
            Get
                Return ResourceManager.GetString("S00075", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00076() As String
            Get
                Return ResourceManager.GetString("S00076", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00077() As String
            Get
                Return ResourceManager.GetString("S00077", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00078() As String
            Get
                Return ResourceManager.GetString("S00078", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00079() As String
            Get
                Return ResourceManager.GetString("S00079", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00080() As String
            Get
                Return ResourceManager.GetString("S00080", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00081() As String
            Get
                Return ResourceManager.GetString("S00081", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00082() As String
            Get
                Return ResourceManager.GetString("S00082", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00083() As String
            Get
                Return ResourceManager.GetString("S00083", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00084() As String
            Get
                Return ResourceManager.GetString("S00084", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00085() As String
            Get
                Return ResourceManager.GetString("S00085", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00086() As String
            Get
                Return ResourceManager.GetString("S00086", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00087() As String
            Get
                Return ResourceManager.GetString("S00087", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00088() As String
            Get
                Return ResourceManager.GetString("S00088", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00089() As String
            Get
                Return ResourceManager.GetString("S00089", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00090() As String
            Get
                Return ResourceManager.GetString("S00090", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00091() As String
            Get
                Return ResourceManager.GetString("S00091", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00092() As String
            Get
                Return ResourceManager.GetString("S00092", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00093() As String
            Get
                Return ResourceManager.GetString("S00093", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00094() As String
            Get
                Return ResourceManager.GetString("S00094", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00095() As String
            Get
                Return ResourceManager.GetString("S00095", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00096() As String
            Get
                Return ResourceManager.GetString("S00096", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00097() As String
            Get
                Return ResourceManager.GetString("S00097", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00098() As String
            Get
                Return ResourceManager.GetString("S00098", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00099() As String
            Get
                Return ResourceManager.GetString("S00099", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00100() As String
            Get
                Return ResourceManager.GetString("S00100", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00101() As String
            Get
                Return ResourceManager.GetString("S00101", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00102() As String
            Get
                Return ResourceManager.GetString("S00102", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00103() As String
            Get
                Return ResourceManager.GetString("S00103", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00104() As String
            Get
                Return ResourceManager.GetString("S00104", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00105() As String
            Get
                Return ResourceManager.GetString("S00105", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00106() As String
            Get
                Return ResourceManager.GetString("S00106", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00107() As String
            Get
                Return ResourceManager.GetString("S00107", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00108() As String
            Get
                Return ResourceManager.GetString("S00108", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00109() As String
            Get
                Return ResourceManager.GetString("S00109", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00110() As String
            Get
                Return ResourceManager.GetString("S00110", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00111() As String
            Get
                Return ResourceManager.GetString("S00111", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00112() As String
            Get
                Return ResourceManager.GetString("S00112", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00113() As String
            Get
                Return ResourceManager.GetString("S00113", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00114() As String
            Get
                Return ResourceManager.GetString("S00114", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00115() As String
            Get
                Return ResourceManager.GetString("S00115", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00116() As String
            Get
                Return ResourceManager.GetString("S00116", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00117() As String
            Get
                Return ResourceManager.GetString("S00117", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00118() As String
            Get
                Return ResourceManager.GetString("S00118", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00119() As String
            Get
                Return ResourceManager.GetString("S00119", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00120() As String
            Get
                Return ResourceManager.GetString("S00120", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00121() As String
            Get
                Return ResourceManager.GetString("S00121", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00122() As String
            Get
                Return ResourceManager.GetString("S00122", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00123() As String
            Get
                Return ResourceManager.GetString("S00123", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00124() As String
            Get
                Return ResourceManager.GetString("S00124", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00125() As String
            Get
                Return ResourceManager.GetString("S00125", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00126() As String
            Get
                Return ResourceManager.GetString("S00126", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00127() As String
            Get
                Return ResourceManager.GetString("S00127", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00128() As String
            Get
                Return ResourceManager.GetString("S00128", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00129() As String
            Get
                Return ResourceManager.GetString("S00129", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00130() As String
            Get
                Return ResourceManager.GetString("S00130", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00131() As String
            Get
                Return ResourceManager.GetString("S00131", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00132() As String
            Get
                Return ResourceManager.GetString("S00132", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00133() As String
            Get
                Return ResourceManager.GetString("S00133", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00134() As String
            Get
                Return ResourceManager.GetString("S00134", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00135() As String
            Get
                Return ResourceManager.GetString("S00135", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00136() As String
            Get
                Return ResourceManager.GetString("S00136", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00137() As String
            Get
                Return ResourceManager.GetString("S00137", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00138() As String
            Get
                Return ResourceManager.GetString("S00138", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00139() As String
            Get
                Return ResourceManager.GetString("S00139", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00140() As String
            Get
                Return ResourceManager.GetString("S00140", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00141() As String
            Get
                Return ResourceManager.GetString("S00141", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00142() As String
            Get
                Return ResourceManager.GetString("S00142", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00143() As String
            Get
                Return ResourceManager.GetString("S00143", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00144() As String
            Get
                Return ResourceManager.GetString("S00144", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00145() As String
            Get
                Return ResourceManager.GetString("S00145", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00146() As String
            Get
                Return ResourceManager.GetString("S00146", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00147() As String
            Get
                Return ResourceManager.GetString("S00147", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00148() As String
            Get
                Return ResourceManager.GetString("S00148", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00149() As String
            Get
                Return ResourceManager.GetString("S00149", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00150() As String
            Get
                Return ResourceManager.GetString("S00150", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00151() As String
            Get
                Return ResourceManager.GetString("S00151", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00152() As String
            Get
                Return ResourceManager.GetString("S00152", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00153() As String
            Get
                Return ResourceManager.GetString("S00153", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00154() As String
            Get
                Return ResourceManager.GetString("S00154", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00155() As String
            Get
                Return ResourceManager.GetString("S00155", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00156() As String
            Get
                Return ResourceManager.GetString("S00156", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00157() As String
            Get
                Return ResourceManager.GetString("S00157", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00158() As String
            Get
                Return ResourceManager.GetString("S00158", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00159() As String
            Get
                Return ResourceManager.GetString("S00159", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00160() As String
            Get
                Return ResourceManager.GetString("S00160", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00161() As String
            Get
                Return ResourceManager.GetString("S00161", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00162() As String
            Get
                Return ResourceManager.GetString("S00162", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00163() As String
            Get
                Return ResourceManager.GetString("S00163", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00164() As String
            Get
                Return ResourceManager.GetString("S00164", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00165() As String
            Get
                Return ResourceManager.GetString("S00165", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00166() As String
            Get
                Return ResourceManager.GetString("S00166", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00167() As String
            Get
                Return ResourceManager.GetString("S00167", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00168() As String
            Get
                Return ResourceManager.GetString("S00168", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00169() As String
            Get
                Return ResourceManager.GetString("S00169", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00170() As String
            Get
                Return ResourceManager.GetString("S00170", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00171() As String
            Get
                Return ResourceManager.GetString("S00171", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00172() As String
            Get
                Return ResourceManager.GetString("S00172", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00173() As String
            Get
                Return ResourceManager.GetString("S00173", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00174() As String
            Get
                Return ResourceManager.GetString("S00174", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00175() As String
            Get
                Return ResourceManager.GetString("S00175", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00176() As String
            Get
                Return ResourceManager.GetString("S00176", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00177() As String
            Get
                Return ResourceManager.GetString("S00177", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00178() As String
            Get
                Return ResourceManager.GetString("S00178", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00179() As String
            Get
                Return ResourceManager.GetString("S00179", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00180() As String
            Get
                Return ResourceManager.GetString("S00180", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00181() As String
            Get
                Return ResourceManager.GetString("S00181", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00182() As String
            Get
                Return ResourceManager.GetString("S00182", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00183() As String
            Get
                Return ResourceManager.GetString("S00183", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00184() As String
            Get
                Return ResourceManager.GetString("S00184", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00185() As String
            Get
                Return ResourceManager.GetString("S00185", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00186() As String
            Get
                Return ResourceManager.GetString("S00186", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00187() As String
            Get
                Return ResourceManager.GetString("S00187", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00188() As String
            Get
                Return ResourceManager.GetString("S00188", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00189() As String
            Get
                Return ResourceManager.GetString("S00189", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00190() As String
            Get
                Return ResourceManager.GetString("S00190", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00191() As String
            Get
                Return ResourceManager.GetString("S00191", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00192() As String
            Get
                Return ResourceManager.GetString("S00192", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00193() As String
            Get
                Return ResourceManager.GetString("S00193", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00194() As String
            Get
                Return ResourceManager.GetString("S00194", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00195() As String
            Get
                Return ResourceManager.GetString("S00195", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00196() As String
            Get
                Return ResourceManager.GetString("S00196", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00197() As String
            Get
                Return ResourceManager.GetString("S00197", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00198() As String
            Get
                Return ResourceManager.GetString("S00198", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00199() As String
            Get
                Return ResourceManager.GetString("S00199", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00200() As String
            Get
                Return ResourceManager.GetString("S00200", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00201() As String
            Get
                Return ResourceManager.GetString("S00201", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00202() As String
            Get
                Return ResourceManager.GetString("S00202", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00203() As String
            Get
                Return ResourceManager.GetString("S00203", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00204() As String
            Get
                Return ResourceManager.GetString("S00204", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00205() As String
            Get
                Return ResourceManager.GetString("S00205", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00206() As String
            Get
                Return ResourceManager.GetString("S00206", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00207() As String
            Get
                Return ResourceManager.GetString("S00207", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00208() As String
            Get
                Return ResourceManager.GetString("S00208", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00209() As String
            Get
                Return ResourceManager.GetString("S00209", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00210() As String
            Get
                Return ResourceManager.GetString("S00210", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00211() As String
            Get
                Return ResourceManager.GetString("S00211", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00212() As String
            Get
                Return ResourceManager.GetString("S00212", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00213() As String
            Get
                Return ResourceManager.GetString("S00213", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00214() As String
            Get
                Return ResourceManager.GetString("S00214", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00215() As String
            Get
                Return ResourceManager.GetString("S00215", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00216() As String
            Get
                Return ResourceManager.GetString("S00216", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00217() As String
            Get
                Return ResourceManager.GetString("S00217", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00218() As String
            Get
                Return ResourceManager.GetString("S00218", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00219() As String
            Get
                Return ResourceManager.GetString("S00219", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00220() As String
            Get
                Return ResourceManager.GetString("S00220", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00221() As String
            Get
                Return ResourceManager.GetString("S00221", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00222() As String
            Get
                Return ResourceManager.GetString("S00222", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00223() As String
            Get
                Return ResourceManager.GetString("S00223", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00224() As String
            Get
                Return ResourceManager.GetString("S00224", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00225() As String
            Get
                Return ResourceManager.GetString("S00225", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00226() As String
            Get
                Return ResourceManager.GetString("S00226", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00227() As String
            Get
                Return ResourceManager.GetString("S00227", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00228() As String
            Get
                Return ResourceManager.GetString("S00228", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00229() As String
            Get
                Return ResourceManager.GetString("S00229", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00230() As String
            Get
                Return ResourceManager.GetString("S00230", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00231() As String
            Get
                Return ResourceManager.GetString("S00231", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00232() As String
            Get
                Return ResourceManager.GetString("S00232", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00233() As String
            Get
                Return ResourceManager.GetString("S00233", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00234() As String
            Get
                Return ResourceManager.GetString("S00234", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00235() As String
            Get
                Return ResourceManager.GetString("S00235", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00236() As String
            Get
                Return ResourceManager.GetString("S00236", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00246() As String
            Get
                Return ResourceManager.GetString("S00246", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00247() As String
            Get
                Return ResourceManager.GetString("S00247", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00248() As String
            Get
                Return ResourceManager.GetString("S00248", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00249() As String
            Get
                Return ResourceManager.GetString("S00249", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00250() As String
            Get
                Return ResourceManager.GetString("S00250", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00251() As String
            Get
                Return ResourceManager.GetString("S00251", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00252() As String
            Get
                Return ResourceManager.GetString("S00252", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00253() As String
            Get
                Return ResourceManager.GetString("S00253", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00254() As String
            Get
                Return ResourceManager.GetString("S00254", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00255() As String
            Get
                Return ResourceManager.GetString("S00255", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00256() As String
            Get
                Return ResourceManager.GetString("S00256", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00257() As String
            Get
                Return ResourceManager.GetString("S00257", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00258() As String
            Get
                Return ResourceManager.GetString("S00258", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00259() As String
            Get
                Return ResourceManager.GetString("S00259", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00260() As String
            Get
                Return ResourceManager.GetString("S00260", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00261() As String
            Get
                Return ResourceManager.GetString("S00261", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00262() As String
            Get
                Return ResourceManager.GetString("S00262", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00263() As String
            Get
                Return ResourceManager.GetString("S00263", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00264() As String
            Get
                Return ResourceManager.GetString("S00264", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00265() As String
            Get
                Return ResourceManager.GetString("S00265", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00266() As String
            Get
                Return ResourceManager.GetString("S00266", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00267() As String
            Get
                Return ResourceManager.GetString("S00267", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00268() As String
            Get
                Return ResourceManager.GetString("S00268", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00269() As String
            Get
                Return ResourceManager.GetString("S00269", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00270() As String
            Get
                Return ResourceManager.GetString("S00270", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00271() As String
            Get
                Return ResourceManager.GetString("S00271", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00272() As String
            Get
                Return ResourceManager.GetString("S00272", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00273() As String
            Get
                Return ResourceManager.GetString("S00273", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00274() As String
            Get
                Return ResourceManager.GetString("S00274", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00275() As String
            Get
                Return ResourceManager.GetString("S00275", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00276() As String
            Get
                Return ResourceManager.GetString("S00276", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00277() As String
            Get
                Return ResourceManager.GetString("S00277", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00278() As String
            Get
                Return ResourceManager.GetString("S00278", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00279() As String
            Get
                Return ResourceManager.GetString("S00279", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00280() As String
            Get
                Return ResourceManager.GetString("S00280", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00281() As String
            Get
                Return ResourceManager.GetString("S00281", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00282() As String
            Get
                Return ResourceManager.GetString("S00282", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00283() As String
            Get
                Return ResourceManager.GetString("S00283", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00284() As String
            Get
                Return ResourceManager.GetString("S00284", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00285() As String
            Get
                Return ResourceManager.GetString("S00285", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00286() As String
            Get
                Return ResourceManager.GetString("S00286", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00287() As String
            Get
                Return ResourceManager.GetString("S00287", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00288() As String
            Get
                Return ResourceManager.GetString("S00288", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00289() As String
            Get
                Return ResourceManager.GetString("S00289", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00290() As String
            Get
                Return ResourceManager.GetString("S00290", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00291() As String
            Get
                Return ResourceManager.GetString("S00291", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00292() As String
            Get
                Return ResourceManager.GetString("S00292", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00293() As String
            Get
                Return ResourceManager.GetString("S00293", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00294() As String
            Get
                Return ResourceManager.GetString("S00294", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00295() As String
            Get
                Return ResourceManager.GetString("S00295", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00296() As String
            Get
                Return ResourceManager.GetString("S00296", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00297() As String
            Get
                Return ResourceManager.GetString("S00297", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00298() As String
            Get
                Return ResourceManager.GetString("S00298", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00299() As String
            Get
                Return ResourceManager.GetString("S00299", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00300() As String
            Get
                Return ResourceManager.GetString("S00300", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00301() As String
            Get
                Return ResourceManager.GetString("S00301", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00302() As String
            Get
                Return ResourceManager.GetString("S00302", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00303() As String
            Get
                Return ResourceManager.GetString("S00303", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00304() As String
            Get
                Return ResourceManager.GetString("S00304", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00305() As String
            Get
                Return ResourceManager.GetString("S00305", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00306() As String
            Get
                Return ResourceManager.GetString("S00306", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00307() As String
            Get
                Return ResourceManager.GetString("S00307", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00308() As String
            Get
                Return ResourceManager.GetString("S00308", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00309() As String
            Get
                Return ResourceManager.GetString("S00309", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00310() As String
            Get
                Return ResourceManager.GetString("S00310", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00311() As String
            Get
                Return ResourceManager.GetString("S00311", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00312() As String
            Get
                Return ResourceManager.GetString("S00312", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00313() As String
            Get
                Return ResourceManager.GetString("S00313", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00314() As String
            Get
                Return ResourceManager.GetString("S00314", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00315() As String
            Get
                Return ResourceManager.GetString("S00315", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00316() As String
            Get
                Return ResourceManager.GetString("S00316", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00317() As String
            Get
                Return ResourceManager.GetString("S00317", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00318() As String
            Get
                Return ResourceManager.GetString("S00318", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00319() As String
            Get
                Return ResourceManager.GetString("S00319", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00320() As String
            Get
                Return ResourceManager.GetString("S00320", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00321() As String
            Get
                Return ResourceManager.GetString("S00321", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00322() As String
            Get
                Return ResourceManager.GetString("S00322", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00323() As String
            Get
                Return ResourceManager.GetString("S00323", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00324() As String
            Get
                Return ResourceManager.GetString("S00324", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00325() As String
            Get
                Return ResourceManager.GetString("S00325", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00326() As String
            Get
                Return ResourceManager.GetString("S00326", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00327() As String
            Get
                Return ResourceManager.GetString("S00327", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00328() As String
            Get
                Return ResourceManager.GetString("S00328", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00329() As String
            Get
                Return ResourceManager.GetString("S00329", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00330() As String
            Get
                Return ResourceManager.GetString("S00330", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00331() As String
            Get
                Return ResourceManager.GetString("S00331", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00332() As String
            Get
                Return ResourceManager.GetString("S00332", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00333() As String
            Get
                Return ResourceManager.GetString("S00333", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00334() As String
            Get
                Return ResourceManager.GetString("S00334", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00335() As String
            Get
                Return ResourceManager.GetString("S00335", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00336() As String
            Get
                Return ResourceManager.GetString("S00336", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00337() As String
            Get
                Return ResourceManager.GetString("S00337", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00338() As String
            Get
                Return ResourceManager.GetString("S00338", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00339() As String
            Get
                Return ResourceManager.GetString("S00339", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00340() As String
            Get
                Return ResourceManager.GetString("S00340", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00341() As String
            Get
                Return ResourceManager.GetString("S00341", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00342() As String
            Get
                Return ResourceManager.GetString("S00342", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00343() As String
            Get
                Return ResourceManager.GetString("S00343", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00344() As String
            Get
                Return ResourceManager.GetString("S00344", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00345() As String
            Get
                Return ResourceManager.GetString("S00345", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00346() As String
            Get
                Return ResourceManager.GetString("S00346", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00347() As String
            Get
                Return ResourceManager.GetString("S00347", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00348() As String
            Get
                Return ResourceManager.GetString("S00348", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00349() As String
            Get
                Return ResourceManager.GetString("S00349", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00350() As String
            Get
                Return ResourceManager.GetString("S00350", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00351() As String
            Get
                Return ResourceManager.GetString("S00351", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00352() As String
            Get
                Return ResourceManager.GetString("S00352", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00353() As String
            Get
                Return ResourceManager.GetString("S00353", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00354() As String
            Get
                Return ResourceManager.GetString("S00354", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00355() As String
            Get
                Return ResourceManager.GetString("S00355", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00356() As String
            Get
                Return ResourceManager.GetString("S00356", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00357() As String
            Get
                Return ResourceManager.GetString("S00357", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00358() As String
            Get
                Return ResourceManager.GetString("S00358", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00359() As String
            Get
                Return ResourceManager.GetString("S00359", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00360() As String
            Get
                Return ResourceManager.GetString("S00360", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00361() As String
            Get
                Return ResourceManager.GetString("S00361", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00362() As String
            Get
                Return ResourceManager.GetString("S00362", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00363() As String
            Get
                Return ResourceManager.GetString("S00363", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00364() As String
            Get
                Return ResourceManager.GetString("S00364", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00368() As String
            Get
                Return ResourceManager.GetString("S00368", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00369() As String
            Get
                Return ResourceManager.GetString("S00369", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00370() As String
            Get
                Return ResourceManager.GetString("S00370", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00371() As String
            Get
                Return ResourceManager.GetString("S00371", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00372() As String
            Get
                Return ResourceManager.GetString("S00372", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00373() As String
            Get
                Return ResourceManager.GetString("S00373", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00374() As String
            Get
                Return ResourceManager.GetString("S00374", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00375() As String
            Get
                Return ResourceManager.GetString("S00375", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00376() As String
            Get
                Return ResourceManager.GetString("S00376", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00377() As String
            Get
                Return ResourceManager.GetString("S00377", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00378() As String
            Get
                Return ResourceManager.GetString("S00378", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00379() As String
            Get
                Return ResourceManager.GetString("S00379", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00380() As String
            Get
                Return ResourceManager.GetString("S00380", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00381() As String
            Get
                Return ResourceManager.GetString("S00381", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00382() As String
            Get
                Return ResourceManager.GetString("S00382", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00383() As String
            Get
                Return ResourceManager.GetString("S00383", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00384() As String
            Get
                Return ResourceManager.GetString("S00384", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00388() As String
            Get
                Return ResourceManager.GetString("S00388", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00390() As String
            Get
                Return ResourceManager.GetString("S00390", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00391() As String
            Get
                Return ResourceManager.GetString("S00391", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00392() As String
            Get
                Return ResourceManager.GetString("S00392", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00393() As String
            Get
                Return ResourceManager.GetString("S00393", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00394() As String
            Get
                Return ResourceManager.GetString("S00394", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00395() As String
            Get
                Return ResourceManager.GetString("S00395", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00396() As String
            Get
                Return ResourceManager.GetString("S00396", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00397() As String
            Get
                Return ResourceManager.GetString("S00397", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00398() As String
            Get
                Return ResourceManager.GetString("S00398", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00399() As String
            Get
                Return ResourceManager.GetString("S00399", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00400() As String
            Get
                Return ResourceManager.GetString("S00400", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00401() As String
            Get
                Return ResourceManager.GetString("S00401", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00402() As String
            Get
                Return ResourceManager.GetString("S00402", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00403() As String
            Get
                Return ResourceManager.GetString("S00403", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00404() As String
            Get
                Return ResourceManager.GetString("S00404", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00405() As String
            Get
                Return ResourceManager.GetString("S00405", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00406() As String
            Get
                Return ResourceManager.GetString("S00406", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00407() As String
            Get
                Return ResourceManager.GetString("S00407", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00408() As String
            Get
                Return ResourceManager.GetString("S00408", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00409() As String
            Get
                Return ResourceManager.GetString("S00409", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00410() As String
            Get
                Return ResourceManager.GetString("S00410", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00411() As String
            Get
                Return ResourceManager.GetString("S00411", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00412() As String
            Get
                Return ResourceManager.GetString("S00412", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00413() As String
            Get
                Return ResourceManager.GetString("S00413", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00414() As String
            Get
                Return ResourceManager.GetString("S00414", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00415() As String
            Get
                Return ResourceManager.GetString("S00415", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00416() As String
            Get
                Return ResourceManager.GetString("S00416", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00417() As String
            Get
                Return ResourceManager.GetString("S00417", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00418() As String
            Get
                Return ResourceManager.GetString("S00418", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00419() As String
            Get
                Return ResourceManager.GetString("S00419", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00420() As String
            Get
                Return ResourceManager.GetString("S00420", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00421() As String
            Get
                Return ResourceManager.GetString("S00421", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00422() As String
            Get
                Return ResourceManager.GetString("S00422", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00423() As String
            Get
                Return ResourceManager.GetString("S00423", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00424() As String
            Get
                Return ResourceManager.GetString("S00424", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00425() As String
            Get
                Return ResourceManager.GetString("S00425", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00426() As String
            Get
                Return ResourceManager.GetString("S00426", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00427() As String
            Get
                Return ResourceManager.GetString("S00427", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00428() As String
            Get
                Return ResourceManager.GetString("S00428", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00429() As String
            Get
                Return ResourceManager.GetString("S00429", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00430() As String
            Get
                Return ResourceManager.GetString("S00430", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00431() As String
            Get
                Return ResourceManager.GetString("S00431", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00432() As String
            Get
                Return ResourceManager.GetString("S00432", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00433() As String
            Get
                Return ResourceManager.GetString("S00433", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00434() As String
            Get
                Return ResourceManager.GetString("S00434", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00435() As String
            Get
                Return ResourceManager.GetString("S00435", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00436() As String
            Get
                Return ResourceManager.GetString("S00436", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00437() As String
            Get
                Return ResourceManager.GetString("S00437", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00438() As String
            Get
                Return ResourceManager.GetString("S00438", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00439() As String
            Get
                Return ResourceManager.GetString("S00439", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00440() As String
            Get
                Return ResourceManager.GetString("S00440", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00441() As String
            Get
                Return ResourceManager.GetString("S00441", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00442() As String
            Get
                Return ResourceManager.GetString("S00442", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00443() As String
            Get
                Return ResourceManager.GetString("S00443", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00444() As String
            Get
                Return ResourceManager.GetString("S00444", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00445() As String
            Get
                Return ResourceManager.GetString("S00445", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00446() As String
            Get
                Return ResourceManager.GetString("S00446", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00447() As String
            Get
                Return ResourceManager.GetString("S00447", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00448() As String
            Get
                Return ResourceManager.GetString("S00448", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00449() As String
            Get
                Return ResourceManager.GetString("S00449", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00450() As String
            Get
                Return ResourceManager.GetString("S00450", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00451() As String
            Get
                Return ResourceManager.GetString("S00451", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00452() As String
            Get
                Return ResourceManager.GetString("S00452", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00453() As String
            Get
                Return ResourceManager.GetString("S00453", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00454() As String
            Get
                Return ResourceManager.GetString("S00454", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00455() As String
            Get
                Return ResourceManager.GetString("S00455", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00456() As String
            Get
                Return ResourceManager.GetString("S00456", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00457() As String
            Get
                Return ResourceManager.GetString("S00457", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00458() As String
            Get
                Return ResourceManager.GetString("S00458", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00459() As String
            Get
                Return ResourceManager.GetString("S00459", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00460() As String
            Get
                Return ResourceManager.GetString("S00460", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00461() As String
            Get
                Return ResourceManager.GetString("S00461", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00462() As String
            Get
                Return ResourceManager.GetString("S00462", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00463() As String
            Get
                Return ResourceManager.GetString("S00463", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00464() As String
            Get
                Return ResourceManager.GetString("S00464", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00465() As String
            Get
                Return ResourceManager.GetString("S00465", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00466() As String
            Get
                Return ResourceManager.GetString("S00466", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00467() As String
            Get
                Return ResourceManager.GetString("S00467", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00468() As String
            Get
                Return ResourceManager.GetString("S00468", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00469() As String
            Get
                Return ResourceManager.GetString("S00469", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00470() As String
            Get
                Return ResourceManager.GetString("S00470", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00471() As String
            Get
                Return ResourceManager.GetString("S00471", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00472() As String
            Get
                Return ResourceManager.GetString("S00472", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00473() As String
            Get
                Return ResourceManager.GetString("S00473", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00474() As String
            Get
                Return ResourceManager.GetString("S00474", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00475() As String
            Get
                Return ResourceManager.GetString("S00475", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00476() As String
            Get
                Return ResourceManager.GetString("S00476", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00477() As String
            Get
                Return ResourceManager.GetString("S00477", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00478() As String
            Get
                Return ResourceManager.GetString("S00478", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00479() As String
            Get
                Return ResourceManager.GetString("S00479", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00480() As String
            Get
                Return ResourceManager.GetString("S00480", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00481() As String
            Get
                Return ResourceManager.GetString("S00481", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00482() As String
            Get
                Return ResourceManager.GetString("S00482", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00483() As String
            Get
                Return ResourceManager.GetString("S00483", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00484() As String
            Get
                Return ResourceManager.GetString("S00484", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00485() As String
            Get
                Return ResourceManager.GetString("S00485", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00486() As String
            Get
                Return ResourceManager.GetString("S00486", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00487() As String
            Get
                Return ResourceManager.GetString("S00487", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00488() As String
            Get
                Return ResourceManager.GetString("S00488", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00489() As String
            Get
                Return ResourceManager.GetString("S00489", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00490() As String
            Get
                Return ResourceManager.GetString("S00490", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00491() As String
            Get
                Return ResourceManager.GetString("S00491", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00492() As String
            Get
                Return ResourceManager.GetString("S00492", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00493() As String
            Get
                Return ResourceManager.GetString("S00493", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00494() As String
            Get
                Return ResourceManager.GetString("S00494", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00495() As String
            Get
                Return ResourceManager.GetString("S00495", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00496() As String
            Get
                Return ResourceManager.GetString("S00496", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00497() As String
            Get
                Return ResourceManager.GetString("S00497", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00498() As String
            Get
                Return ResourceManager.GetString("S00498", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00499() As String
            Get
                Return ResourceManager.GetString("S00499", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00500() As String
            Get
                Return ResourceManager.GetString("S00500", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00501() As String
            Get
                Return ResourceManager.GetString("S00501", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00502() As String
            Get
                Return ResourceManager.GetString("S00502", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00503() As String
            Get
                Return ResourceManager.GetString("S00503", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00504() As String
            Get
                Return ResourceManager.GetString("S00504", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00505() As String
            Get
                Return ResourceManager.GetString("S00505", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00506() As String
            Get
                Return ResourceManager.GetString("S00506", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00507() As String
            Get
                Return ResourceManager.GetString("S00507", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00508() As String
            Get
                Return ResourceManager.GetString("S00508", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00509() As String
            Get
                Return ResourceManager.GetString("S00509", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00510() As String
            Get
                Return ResourceManager.GetString("S00510", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00511() As String
            Get
                Return ResourceManager.GetString("S00511", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00512() As String
            Get
                Return ResourceManager.GetString("S00512", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00513() As String
            Get
                Return ResourceManager.GetString("S00513", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00514() As String
            Get
                Return ResourceManager.GetString("S00514", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00515() As String
            Get
                Return ResourceManager.GetString("S00515", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00516() As String
            Get
                Return ResourceManager.GetString("S00516", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00517() As String
            Get
                Return ResourceManager.GetString("S00517", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00518() As String
            Get
                Return ResourceManager.GetString("S00518", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00519() As String
            Get
                Return ResourceManager.GetString("S00519", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00520() As String
            Get
                Return ResourceManager.GetString("S00520", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00521() As String
            Get
                Return ResourceManager.GetString("S00521", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00522() As String
            Get
                Return ResourceManager.GetString("S00522", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00523() As String
            Get
                Return ResourceManager.GetString("S00523", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00524() As String
            Get
                Return ResourceManager.GetString("S00524", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00525() As String
            Get
                Return ResourceManager.GetString("S00525", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00526() As String
            Get
                Return ResourceManager.GetString("S00526", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00527() As String
            Get
                Return ResourceManager.GetString("S00527", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00528() As String
            Get
                Return ResourceManager.GetString("S00528", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00529() As String
            Get
                Return ResourceManager.GetString("S00529", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00530() As String
            Get
                Return ResourceManager.GetString("S00530", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00531() As String
            Get
                Return ResourceManager.GetString("S00531", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00532() As String
            Get
                Return ResourceManager.GetString("S00532", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00533() As String
            Get
                Return ResourceManager.GetString("S00533", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00534() As String
            Get
                Return ResourceManager.GetString("S00534", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00535() As String
            Get
                Return ResourceManager.GetString("S00535", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00536() As String
            Get
                Return ResourceManager.GetString("S00536", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00537() As String
            Get
                Return ResourceManager.GetString("S00537", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00538() As String
            Get
                Return ResourceManager.GetString("S00538", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00539() As String
            Get
                Return ResourceManager.GetString("S00539", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00540() As String
            Get
                Return ResourceManager.GetString("S00540", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00541() As String
            Get
                Return ResourceManager.GetString("S00541", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00542() As String
            Get
                Return ResourceManager.GetString("S00542", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00543() As String
            Get
                Return ResourceManager.GetString("S00543", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00544() As String
            Get
                Return ResourceManager.GetString("S00544", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00545() As String
            Get
                Return ResourceManager.GetString("S00545", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00546() As String
            Get
                Return ResourceManager.GetString("S00546", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00547() As String
            Get
                Return ResourceManager.GetString("S00547", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00548() As String
            Get
                Return ResourceManager.GetString("S00548", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00549() As String
            Get
                Return ResourceManager.GetString("S00549", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00550() As String
            Get
                Return ResourceManager.GetString("S00550", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00551() As String
            Get
                Return ResourceManager.GetString("S00551", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00552() As String
            Get
                Return ResourceManager.GetString("S00552", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00553() As String
            Get
                Return ResourceManager.GetString("S00553", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00554() As String
            Get
                Return ResourceManager.GetString("S00554", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00555() As String
            Get
                Return ResourceManager.GetString("S00555", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00556() As String
            Get
                Return ResourceManager.GetString("S00556", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00557() As String
            Get
                Return ResourceManager.GetString("S00557", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00558() As String
            Get
                Return ResourceManager.GetString("S00558", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00559() As String
            Get
                Return ResourceManager.GetString("S00559", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00560() As String
            Get
                Return ResourceManager.GetString("S00560", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00561() As String
            Get
                Return ResourceManager.GetString("S00561", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00562() As String
            Get
                Return ResourceManager.GetString("S00562", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00563() As String
            Get
                Return ResourceManager.GetString("S00563", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00564() As String
            Get
                Return ResourceManager.GetString("S00564", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00565() As String
            Get
                Return ResourceManager.GetString("S00565", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00566() As String
            Get
                Return ResourceManager.GetString("S00566", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00567() As String
            Get
                Return ResourceManager.GetString("S00567", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00568() As String
            Get
                Return ResourceManager.GetString("S00568", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00569() As String
            Get
                Return ResourceManager.GetString("S00569", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00570() As String
            Get
                Return ResourceManager.GetString("S00570", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00571() As String
            Get
                Return ResourceManager.GetString("S00571", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00572() As String
            Get
                Return ResourceManager.GetString("S00572", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00573() As String
            Get
                Return ResourceManager.GetString("S00573", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00574() As String
            Get
                Return ResourceManager.GetString("S00574", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00575() As String
            Get
                Return ResourceManager.GetString("S00575", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00576() As String
            Get
                Return ResourceManager.GetString("S00576", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00577() As String
            Get
                Return ResourceManager.GetString("S00577", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00578() As String
            Get
                Return ResourceManager.GetString("S00578", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00579() As String
            Get
                Return ResourceManager.GetString("S00579", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00580() As String
            Get
                Return ResourceManager.GetString("S00580", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00581() As String
            Get
                Return ResourceManager.GetString("S00581", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00582() As String
            Get
                Return ResourceManager.GetString("S00582", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00583() As String
            Get
                Return ResourceManager.GetString("S00583", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00584() As String
            Get
                Return ResourceManager.GetString("S00584", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00585() As String
            Get
                Return ResourceManager.GetString("S00585", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00586() As String
            Get
                Return ResourceManager.GetString("S00586", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00587() As String
            Get
                Return ResourceManager.GetString("S00587", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00588() As String
            Get
                Return ResourceManager.GetString("S00588", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00589() As String
            Get
                Return ResourceManager.GetString("S00589", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00590() As String
            Get
                Return ResourceManager.GetString("S00590", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00591() As String
            Get
                Return ResourceManager.GetString("S00591", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00592() As String
            Get
                Return ResourceManager.GetString("S00592", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00593() As String
            Get
                Return ResourceManager.GetString("S00593", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00594() As String
            Get
                Return ResourceManager.GetString("S00594", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00595() As String
            Get
                Return ResourceManager.GetString("S00595", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00596() As String
            Get
                Return ResourceManager.GetString("S00596", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00597() As String
            Get
                Return ResourceManager.GetString("S00597", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00598() As String
            Get
                Return ResourceManager.GetString("S00598", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00599() As String
            Get
                Return ResourceManager.GetString("S00599", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00600() As String
            Get
                Return ResourceManager.GetString("S00600", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00601() As String
            Get
                Return ResourceManager.GetString("S00601", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00602() As String
            Get
                Return ResourceManager.GetString("S00602", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00603() As String
            Get
                Return ResourceManager.GetString("S00603", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00604() As String
            Get
                Return ResourceManager.GetString("S00604", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00605() As String
            Get
                Return ResourceManager.GetString("S00605", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00606() As String
            Get
                Return ResourceManager.GetString("S00606", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00607() As String
            Get
                Return ResourceManager.GetString("S00607", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00608() As String
            Get
                Return ResourceManager.GetString("S00608", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00609() As String
            Get
                Return ResourceManager.GetString("S00609", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00610() As String
            Get
                Return ResourceManager.GetString("S00610", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00611() As String
            Get
                Return ResourceManager.GetString("S00611", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00612() As String
            Get
                Return ResourceManager.GetString("S00612", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00613() As String
            Get
                Return ResourceManager.GetString("S00613", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00614() As String
            Get
                Return ResourceManager.GetString("S00614", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00615() As String
            Get
                Return ResourceManager.GetString("S00615", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00616() As String
            Get
                Return ResourceManager.GetString("S00616", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00617() As String
            Get
                Return ResourceManager.GetString("S00617", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00618() As String
            Get
                Return ResourceManager.GetString("S00618", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00619() As String
            Get
                Return ResourceManager.GetString("S00619", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00620() As String
            Get
                Return ResourceManager.GetString("S00620", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00621() As String
            Get
                Return ResourceManager.GetString("S00621", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00622() As String
            Get
                Return ResourceManager.GetString("S00622", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00623() As String
            Get
                Return ResourceManager.GetString("S00623", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00624() As String
            Get
                Return ResourceManager.GetString("S00624", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00625() As String
            Get
                Return ResourceManager.GetString("S00625", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00626() As String
            Get
                Return ResourceManager.GetString("S00626", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00627() As String
            Get
                Return ResourceManager.GetString("S00627", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00628() As String
            Get
                Return ResourceManager.GetString("S00628", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00629() As String
            Get
                Return ResourceManager.GetString("S00629", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00630() As String
            Get
                Return ResourceManager.GetString("S00630", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00631() As String
            Get
                Return ResourceManager.GetString("S00631", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00632() As String
            Get
                Return ResourceManager.GetString("S00632", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00633() As String
            Get
                Return ResourceManager.GetString("S00633", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00634() As String
            Get
                Return ResourceManager.GetString("S00634", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00635() As String
            Get
                Return ResourceManager.GetString("S00635", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00636() As String
            Get
                Return ResourceManager.GetString("S00636", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00637() As String
            Get
                Return ResourceManager.GetString("S00637", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00638() As String
            Get
                Return ResourceManager.GetString("S00638", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00639() As String
            Get
                Return ResourceManager.GetString("S00639", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00640() As String
            Get
                Return ResourceManager.GetString("S00640", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00641() As String
            Get
                Return ResourceManager.GetString("S00641", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00642() As String
            Get
                Return ResourceManager.GetString("S00642", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00643() As String
            Get
                Return ResourceManager.GetString("S00643", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00644() As String
            Get
                Return ResourceManager.GetString("S00644", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00645() As String
            Get
                Return ResourceManager.GetString("S00645", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00646() As String
            Get
                Return ResourceManager.GetString("S00646", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00647() As String
            Get
                Return ResourceManager.GetString("S00647", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00648() As String
            Get
                Return ResourceManager.GetString("S00648", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00649() As String
            Get
                Return ResourceManager.GetString("S00649", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00650() As String
            Get
                Return ResourceManager.GetString("S00650", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00651() As String
            Get
                Return ResourceManager.GetString("S00651", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00652() As String
            Get
                Return ResourceManager.GetString("S00652", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00653() As String
            Get
                Return ResourceManager.GetString("S00653", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00654() As String
            Get
                Return ResourceManager.GetString("S00654", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00655() As String
            Get
                Return ResourceManager.GetString("S00655", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00656() As String
            Get
                Return ResourceManager.GetString("S00656", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00657() As String
            Get
                Return ResourceManager.GetString("S00657", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00658() As String
            Get
                Return ResourceManager.GetString("S00658", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00659() As String
            Get
                Return ResourceManager.GetString("S00659", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00660() As String
            Get
                Return ResourceManager.GetString("S00660", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00661() As String
            Get
                Return ResourceManager.GetString("S00661", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00662() As String
            Get
                Return ResourceManager.GetString("S00662", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00663() As String
            Get
                Return ResourceManager.GetString("S00663", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00664() As String
            Get
                Return ResourceManager.GetString("S00664", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00665() As String
            Get
                Return ResourceManager.GetString("S00665", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00666() As String
            Get
                Return ResourceManager.GetString("S00666", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00667() As String
            Get
                Return ResourceManager.GetString("S00667", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00668() As String
            Get
                Return ResourceManager.GetString("S00668", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00669() As String
            Get
                Return ResourceManager.GetString("S00669", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00670() As String
            Get
                Return ResourceManager.GetString("S00670", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00671() As String
            Get
                Return ResourceManager.GetString("S00671", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00672() As String
            Get
                Return ResourceManager.GetString("S00672", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00673() As String
            Get
                Return ResourceManager.GetString("S00673", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00674() As String
            Get
                Return ResourceManager.GetString("S00674", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00675() As String
            Get
                Return ResourceManager.GetString("S00675", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00676() As String
            Get
                Return ResourceManager.GetString("S00676", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00677() As String
            Get
                Return ResourceManager.GetString("S00677", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00678() As String
            Get
                Return ResourceManager.GetString("S00678", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00679() As String
            Get
                Return ResourceManager.GetString("S00679", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00680() As String
            Get
                Return ResourceManager.GetString("S00680", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00681() As String
            Get
                Return ResourceManager.GetString("S00681", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00682() As String
            Get
                Return ResourceManager.GetString("S00682", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00683() As String
            Get
                Return ResourceManager.GetString("S00683", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00684() As String
            Get
                Return ResourceManager.GetString("S00684", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00685() As String
            Get
                Return ResourceManager.GetString("S00685", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00686() As String
            Get
                Return ResourceManager.GetString("S00686", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00687() As String
            Get
                Return ResourceManager.GetString("S00687", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00688() As String
            Get
                Return ResourceManager.GetString("S00688", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00689() As String
            Get
                Return ResourceManager.GetString("S00689", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00690() As String
            Get
                Return ResourceManager.GetString("S00690", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00691() As String
            Get
                Return ResourceManager.GetString("S00691", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00692() As String
            Get
                Return ResourceManager.GetString("S00692", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00693() As String
            Get
                Return ResourceManager.GetString("S00693", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00694() As String
            Get
                Return ResourceManager.GetString("S00694", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00695() As String
            Get
                Return ResourceManager.GetString("S00695", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00696() As String
            Get
                Return ResourceManager.GetString("S00696", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00697() As String
            Get
                Return ResourceManager.GetString("S00697", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00698() As String
            Get
                Return ResourceManager.GetString("S00698", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00699() As String
            Get
                Return ResourceManager.GetString("S00699", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00700() As String
            Get
                Return ResourceManager.GetString("S00700", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00701() As String
            Get
                Return ResourceManager.GetString("S00701", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00702() As String
            Get
                Return ResourceManager.GetString("S00702", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00703() As String
            Get
                Return ResourceManager.GetString("S00703", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00704() As String
            Get
                Return ResourceManager.GetString("S00704", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00705() As String
            Get
                Return ResourceManager.GetString("S00705", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00706() As String
            Get
                Return ResourceManager.GetString("S00706", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00707() As String
            Get
                Return ResourceManager.GetString("S00707", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00708() As String
            Get
                Return ResourceManager.GetString("S00708", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00709() As String
            Get
                Return ResourceManager.GetString("S00709", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00710() As String
            Get
                Return ResourceManager.GetString("S00710", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00711() As String
            Get
                Return ResourceManager.GetString("S00711", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00712() As String
            Get
                Return ResourceManager.GetString("S00712", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00713() As String
            Get
                Return ResourceManager.GetString("S00713", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00714() As String
            Get
                Return ResourceManager.GetString("S00714", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00715() As String
            Get
                Return ResourceManager.GetString("S00715", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00716() As String
            Get
                Return ResourceManager.GetString("S00716", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00717() As String
            Get
                Return ResourceManager.GetString("S00717", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00718() As String
            Get
                Return ResourceManager.GetString("S00718", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00719() As String
            Get
                Return ResourceManager.GetString("S00719", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00720() As String
            Get
                Return ResourceManager.GetString("S00720", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00721() As String
            Get
                Return ResourceManager.GetString("S00721", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00722() As String
            Get
                Return ResourceManager.GetString("S00722", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00723() As String
            Get
                Return ResourceManager.GetString("S00723", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00724() As String
            Get
                Return ResourceManager.GetString("S00724", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00725() As String
            Get
                Return ResourceManager.GetString("S00725", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00726() As String
            Get
                Return ResourceManager.GetString("S00726", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00727() As String
            Get
                Return ResourceManager.GetString("S00727", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00728() As String
            Get
                Return ResourceManager.GetString("S00728", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00729() As String
            Get
                Return ResourceManager.GetString("S00729", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00730() As String
            Get
                Return ResourceManager.GetString("S00730", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00731() As String
            Get
                Return ResourceManager.GetString("S00731", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00732() As String
            Get
                Return ResourceManager.GetString("S00732", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00733() As String
            Get
                Return ResourceManager.GetString("S00733", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00734() As String
            Get
                Return ResourceManager.GetString("S00734", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00735() As String
            Get
                Return ResourceManager.GetString("S00735", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00736() As String
            Get
                Return ResourceManager.GetString("S00736", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00737() As String
            Get
                Return ResourceManager.GetString("S00737", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00738() As String
            Get
                Return ResourceManager.GetString("S00738", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00739() As String
            Get
                Return ResourceManager.GetString("S00739", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00740() As String
            Get
                Return ResourceManager.GetString("S00740", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00741() As String
            Get
                Return ResourceManager.GetString("S00741", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00742() As String
            Get
                Return ResourceManager.GetString("S00742", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00743() As String
            Get
                Return ResourceManager.GetString("S00743", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00744() As String
            Get
                Return ResourceManager.GetString("S00744", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00745() As String
            Get
                Return ResourceManager.GetString("S00745", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00746() As String
            Get
                Return ResourceManager.GetString("S00746", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00747() As String
            Get
                Return ResourceManager.GetString("S00747", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00748() As String
            Get
                Return ResourceManager.GetString("S00748", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00749() As String
            Get
                Return ResourceManager.GetString("S00749", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00750() As String
            Get
                Return ResourceManager.GetString("S00750", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00751() As String
            Get
                Return ResourceManager.GetString("S00751", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00752() As String
            Get
                Return ResourceManager.GetString("S00752", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00753() As String
            Get
                Return ResourceManager.GetString("S00753", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00754() As String
            Get
                Return ResourceManager.GetString("S00754", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00755() As String
            Get
                Return ResourceManager.GetString("S00755", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00756() As String
            Get
                Return ResourceManager.GetString("S00756", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00757() As String
            Get
                Return ResourceManager.GetString("S00757", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00758() As String
            Get
                Return ResourceManager.GetString("S00758", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00759() As String
            Get
                Return ResourceManager.GetString("S00759", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00760() As String
            Get
                Return ResourceManager.GetString("S00760", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00761() As String
            Get
                Return ResourceManager.GetString("S00761", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00762() As String
            Get
                Return ResourceManager.GetString("S00762", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00763() As String
            Get
                Return ResourceManager.GetString("S00763", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00764() As String
            Get
                Return ResourceManager.GetString("S00764", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00765() As String
            Get
                Return ResourceManager.GetString("S00765", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00766() As String
            Get
                Return ResourceManager.GetString("S00766", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00767() As String
            Get
                Return ResourceManager.GetString("S00767", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00768() As String
            Get
                Return ResourceManager.GetString("S00768", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00769() As String
            Get
                Return ResourceManager.GetString("S00769", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00770() As String
            Get
                Return ResourceManager.GetString("S00770", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00771() As String
            Get
                Return ResourceManager.GetString("S00771", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00772() As String
            Get
                Return ResourceManager.GetString("S00772", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00773() As String
            Get
                Return ResourceManager.GetString("S00773", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00774() As String
            Get
                Return ResourceManager.GetString("S00774", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00775() As String
            Get
                Return ResourceManager.GetString("S00775", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00776() As String
            Get
                Return ResourceManager.GetString("S00776", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00777() As String
            Get
                Return ResourceManager.GetString("S00777", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00778() As String
            Get
                Return ResourceManager.GetString("S00778", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00779() As String
            Get
                Return ResourceManager.GetString("S00779", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00780() As String
            Get
                Return ResourceManager.GetString("S00780", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00781() As String
            Get
                Return ResourceManager.GetString("S00781", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00782() As String
            Get
                Return ResourceManager.GetString("S00782", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00783() As String
            Get
                Return ResourceManager.GetString("S00783", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00784() As String
            Get
                Return ResourceManager.GetString("S00784", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00785() As String
            Get
                Return ResourceManager.GetString("S00785", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00786() As String
            Get
                Return ResourceManager.GetString("S00786", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00787() As String
            Get
                Return ResourceManager.GetString("S00787", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00788() As String
            Get
                Return ResourceManager.GetString("S00788", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00789() As String
            Get
                Return ResourceManager.GetString("S00789", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00790() As String
            Get
                Return ResourceManager.GetString("S00790", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00791() As String
            Get
                Return ResourceManager.GetString("S00791", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00792() As String
            Get
                Return ResourceManager.GetString("S00792", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00793() As String
            Get
                Return ResourceManager.GetString("S00793", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00794() As String
            Get
                Return ResourceManager.GetString("S00794", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00795() As String
            Get
                Return ResourceManager.GetString("S00795", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00796() As String
            Get
                Return ResourceManager.GetString("S00796", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00797() As String
            Get
                Return ResourceManager.GetString("S00797", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00798() As String
            Get
                Return ResourceManager.GetString("S00798", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00799() As String
            Get
                Return ResourceManager.GetString("S00799", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00800() As String
            Get
                Return ResourceManager.GetString("S00800", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00801() As String
            Get
                Return ResourceManager.GetString("S00801", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00802() As String
            Get
                Return ResourceManager.GetString("S00802", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00803() As String
            Get
                Return ResourceManager.GetString("S00803", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00804() As String
            Get
                Return ResourceManager.GetString("S00804", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00805() As String
            Get
                Return ResourceManager.GetString("S00805", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00806() As String
            Get
                Return ResourceManager.GetString("S00806", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00807() As String
            Get
                Return ResourceManager.GetString("S00807", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00808() As String
            Get
                Return ResourceManager.GetString("S00808", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00809() As String
            Get
                Return ResourceManager.GetString("S00809", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00810() As String
            Get
                Return ResourceManager.GetString("S00810", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00811() As String
            Get
                Return ResourceManager.GetString("S00811", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S00812() As String
            Get
                Return ResourceManager.GetString("S00812", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01000() As String
            Get
                Return ResourceManager.GetString("S01000", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01001() As String
            Get
                Return ResourceManager.GetString("S01001", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01002() As String
            Get
                Return ResourceManager.GetString("S01002", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01003() As String
            Get
                Return ResourceManager.GetString("S01003", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01004() As String
            Get
                Return ResourceManager.GetString("S01004", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01005() As String
            Get
                Return ResourceManager.GetString("S01005", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01006() As String
            Get
                Return ResourceManager.GetString("S01006", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01007() As String
            Get
                Return ResourceManager.GetString("S01007", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01008() As String
            Get
                Return ResourceManager.GetString("S01008", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01009() As String
            Get
                Return ResourceManager.GetString("S01009", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01010() As String
            Get
                Return ResourceManager.GetString("S01010", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01011() As String
            Get
                Return ResourceManager.GetString("S01011", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01012() As String
            Get
                Return ResourceManager.GetString("S01012", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01013() As String
            Get
                Return ResourceManager.GetString("S01013", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01014() As String
            Get
                Return ResourceManager.GetString("S01014", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01015() As String
            Get
                Return ResourceManager.GetString("S01015", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01016() As String
            Get
                Return ResourceManager.GetString("S01016", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01017() As String
            Get
                Return ResourceManager.GetString("S01017", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01018() As String
            Get
                Return ResourceManager.GetString("S01018", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01019() As String
            Get
                Return ResourceManager.GetString("S01019", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01020() As String
            Get
                Return ResourceManager.GetString("S01020", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01021() As String
            Get
                Return ResourceManager.GetString("S01021", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01022() As String
            Get
                Return ResourceManager.GetString("S01022", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01023() As String
            Get
                Return ResourceManager.GetString("S01023", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01024() As String
            Get
                Return ResourceManager.GetString("S01024", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01025() As String
            Get
                Return ResourceManager.GetString("S01025", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01026() As String
            Get
                Return ResourceManager.GetString("S01026", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01027() As String
            Get
                Return ResourceManager.GetString("S01027", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01028() As String
            Get
                Return ResourceManager.GetString("S01028", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01029() As String
            Get
                Return ResourceManager.GetString("S01029", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01030() As String
            Get
                Return ResourceManager.GetString("S01030", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01031() As String
            Get
                Return ResourceManager.GetString("S01031", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01032() As String
            Get
                Return ResourceManager.GetString("S01032", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01033() As String
            Get
                Return ResourceManager.GetString("S01033", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01034() As String
            Get
                Return ResourceManager.GetString("S01034", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01035() As String
            Get
                Return ResourceManager.GetString("S01035", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01036() As String
            Get
                Return ResourceManager.GetString("S01036", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01037() As String
            Get
                Return ResourceManager.GetString("S01037", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01038() As String
            Get
                Return ResourceManager.GetString("S01038", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01039() As String
            Get
                Return ResourceManager.GetString("S01039", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01040() As String
            Get
                Return ResourceManager.GetString("S01040", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01041() As String
            Get
                Return ResourceManager.GetString("S01041", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01042() As String
            Get
                Return ResourceManager.GetString("S01042", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01043() As String
            Get
                Return ResourceManager.GetString("S01043", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01044() As String
            Get
                Return ResourceManager.GetString("S01044", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01045() As String
            Get
                Return ResourceManager.GetString("S01045", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01046() As String
            Get
                Return ResourceManager.GetString("S01046", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01047() As String
            Get
                Return ResourceManager.GetString("S01047", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01048() As String
            Get
                Return ResourceManager.GetString("S01048", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01049() As String
            Get
                Return ResourceManager.GetString("S01049", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01050() As String
            Get
                Return ResourceManager.GetString("S01050", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01051() As String
            Get
                Return ResourceManager.GetString("S01051", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01052() As String
            Get
                Return ResourceManager.GetString("S01052", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01053() As String
            Get
                Return ResourceManager.GetString("S01053", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01054() As String
            Get
                Return ResourceManager.GetString("S01054", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01055() As String
            Get
                Return ResourceManager.GetString("S01055", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01056() As String
            Get
                Return ResourceManager.GetString("S01056", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01057() As String
            Get
                Return ResourceManager.GetString("S01057", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01058() As String
            Get
                Return ResourceManager.GetString("S01058", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01059() As String
            Get
                Return ResourceManager.GetString("S01059", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01060() As String
            Get
                Return ResourceManager.GetString("S01060", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01061() As String
            Get
                Return ResourceManager.GetString("S01061", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01062() As String
            Get
                Return ResourceManager.GetString("S01062", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01063() As String
            Get
                Return ResourceManager.GetString("S01063", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01064() As String
            Get
                Return ResourceManager.GetString("S01064", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01065() As String
            Get
                Return ResourceManager.GetString("S01065", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01066() As String
            Get
                Return ResourceManager.GetString("S01066", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01067() As String
            Get
                Return ResourceManager.GetString("S01067", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01068() As String
            Get
                Return ResourceManager.GetString("S01068", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01069() As String
            Get
                Return ResourceManager.GetString("S01069", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01070() As String
            Get
                Return ResourceManager.GetString("S01070", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01071() As String
            Get
                Return ResourceManager.GetString("S01071", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01072() As String
            Get
                Return ResourceManager.GetString("S01072", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01073() As String
            Get
                Return ResourceManager.GetString("S01073", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01074() As String
            Get
                Return ResourceManager.GetString("S01074", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01075() As String
            Get
                Return ResourceManager.GetString("S01075", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01076() As String
            Get
                Return ResourceManager.GetString("S01076", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01077() As String
            Get
                Return ResourceManager.GetString("S01077", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01078() As String
            Get
                Return ResourceManager.GetString("S01078", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01079() As String
            Get
                Return ResourceManager.GetString("S01079", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01080() As String
            Get
                Return ResourceManager.GetString("S01080", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01081() As String
            Get
                Return ResourceManager.GetString("S01081", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01082() As String
            Get
                Return ResourceManager.GetString("S01082", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01083() As String
            Get
                Return ResourceManager.GetString("S01083", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01085() As String
            Get
                Return ResourceManager.GetString("S01085", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01086() As String
            Get
                Return ResourceManager.GetString("S01086", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01087() As String
            Get
                Return ResourceManager.GetString("S01087", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01088() As String
            Get
                Return ResourceManager.GetString("S01088", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01089() As String
            Get
                Return ResourceManager.GetString("S01089", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01090() As String
            Get
                Return ResourceManager.GetString("S01090", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S01091() As String
            Get
                Return ResourceManager.GetString("S01091", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S24575() As String
            Get
                Return ResourceManager.GetString("S24575", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S24576() As String
            Get
                Return ResourceManager.GetString("S24576", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property S24577() As String
            Get
                Return ResourceManager.GetString("S24577", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
