' Base page that sets each request's thread culture from the browser's first language and a
' configured whitelist, and loads the localized year title. Page_Init then records the culture
' name and picks up the session's connection; ASP.NET calls InitializeCulture before Init, so
' mName sees the culture chosen here.
Imports System.Web.UI
Imports System.Resources
Imports System.Configuration
Imports System.Threading
Imports System.Globalization
Public MustInherit Class ESBasePage
    Inherits Page

    Public mRm As ResourceManager = Resources.res.ResourceManager '资源管理器
    ''TD2993用于存储语言（strCultureName）前进行比较
    Public mName As String = ""
    Public thisConn As connInfo '当前连接对象

    ''' <summary>
    ''' 年度名称，用于ppm查询后返回的resxml的处理
    ''' </summary>
    ''' <remarks></remarks>
    Public m_sTitle As String

    Protected Overrides Sub InitializeCulture()
        Try
            Dim lang As String = Request.UserLanguages(0)
            lang = lang.ToLower()

            ' The language must appear between pipes in the Cultures setting, so "en-us" matches a
            ' value like "|zh-cn|en-us|" but not a partial tag; otherwise DefaultCulture is used.
            If ConfigurationManager.AppSettings("Cultures").IndexOf("|" + lang + "|") = -1 Then
                lang = ConfigurationManager.AppSettings("DefaultCulture")
            End If
            Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(lang)
        Catch
            Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(ConfigurationManager.AppSettings("DefaultCulture"))
        End Try
        Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture
        ' Read after the culture is set, so the resource lookup returns the text for the chosen
        ' language.
        m_sTitle = Resources.res.S01091
    End Sub

    '取得当前线程的语种
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        mName = Thread.CurrentThread.CurrentUICulture.Name.ToLower
        ' With no "conn" in session, thisConn keeps its current value.
        If Not Session("conn") Is Nothing Then
            thisConn = CType(Session("conn"), connInfo)
        End If
    End Sub

End Class
