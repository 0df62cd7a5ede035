''' <summary>
''' 用来生成图片验证码的类
''' </summary>
''' <remarks></remarks>
Public Class ESImgCode
    ' The settings, like the code and image, are kept per thread, so that each request reads its
    ' own. Their initial values hold only on the first thread; a request sets them before use.
    ''' <summary>
    ''' 验证码字符数
    ''' </summary>
    ''' <remarks></remarks>
    <ThreadStatic()> Private Shared miCharNum As Integer = 4

    ''' <summary>
    ''' 验证码字符生成模式
    ''' </summary>
    ''' <remarks>
    ''' 1为数字，2为字母，3为数字加字母
    ''' </remarks>
    <ThreadStatic()> Private Shared miCharMode As Integer = 1

    ''' <summary>
    ''' 验证码校验时大小写是否敏感
    ''' </summary>
    ''' <remarks>
    ''' 0为不敏感，1为敏感
    ''' </remarks>
    <ThreadStatic()> Private Shared miVerityMode As Integer = 0

    ''' <summary>
    ''' 验证码字符显示字体
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared msFont As String = "Arial"

    ''' <summary>
    ''' 生成图片宽度
    ''' </summary>
    ''' <remarks></remarks>
    <ThreadStatic()> Private Shared miWidth As Integer = 0

    ''' <summary>
    ''' 生成图片高度
    ''' </summary>
    ''' <remarks></remarks>
    <ThreadStatic()> Private Shared miHeight As Integer = 20

    ''' <summary>
    ''' 验证码字符数
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared WriteOnly Property CharNum() As Integer
        Set(ByVal value As Integer)
            miCharNum = value
        End Set
    End Property

    ''' <summary>
    ''' 验证码字符生成模式
    ''' </summary>
    ''' <value>1为数字，2为字母，3为数字加字母</value>
    ''' <remarks></remarks>
    Public Shared WriteOnly Property CharMode() As Integer
        Set(ByVal value As Integer)
            miCharMode = value
        End Set
    End Property

    ''' <summary>
    ''' 验证码校验时大小写是否敏感
    ''' </summary>
    ''' <value> 0为不敏感，1为敏感</value>
    ''' <remarks></remarks>
    Public Shared WriteOnly Property VerityMode() As Integer
        Set(ByVal value As Integer)
            miVerityMode = value
        End Set
    End Property

    ''' <summary>
    ''' 验证码字符显示字体
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared WriteOnly Property Font() As String
        Set(ByVal value As String)
            msFont = value
        End Set
    End Property

    ''' <summary>
    ''' 生成图片宽度
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared WriteOnly Property ImgWidth() As Integer
        Set(ByVal value As Integer)
            miWidth = value
        End Set
    End Property

    ''' <summary>
    ''' 生成图片高度
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared WriteOnly Property ImgHeight() As Integer
        Set(ByVal value As Integer)
            miHeight = value
        End Set
    End Property

    ' The code and its image are kept per thread, so that two requests making codes at once each
    ' read back their own.
    <ThreadStatic()> Private Shared msCode As String
    Public Shared ReadOnly Property Code() As String
        Get
            Return msCode
        End Get
    End Property

    <ThreadStatic()> Private Shared mImg As System.Drawing.Image
    Public Shared ReadOnly Property Img() As System.Drawing.Image
        Get
            Return mImg
        End Get
    End Property

    Private Shared miErrNumber As Integer
    Public Shared ReadOnly Property ErrNumber() As Integer
        Get
            Return miErrNumber
        End Get
    End Property

    Private Shared msErrDescription As String
    Public Shared ReadOnly Property ErrDescription() As String
        Get
            Return msErrDescription
        End Get
    End Property

    Private Const miFontSize As Integer = 12
    Private Const miConstWidthDegree As Integer = 12
    Private Const miConstHeight As Integer = 20

    ''' <summary>
    ''' 生成随机验证码
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared Function CreateImg() As Boolean

        If miCharNum < 2 Or miCharNum > 8 Then     '边界检查
            miCharNum = 4
        End If
        msCode = GetRandomCode()

        If miWidth <= 0 Then                       '若没有赋值，则根据字符数计算长度
            miWidth = Math.Ceiling(miCharNum * miConstWidthDegree)
        End If
        If miHeight <= 0 Then
            miHeight = miConstHeight
        End If

        Dim bm As New System.Drawing.Bitmap(miWidth, miHeight)     '生成位图对象
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)      '获取图形对象
        Try
            g.Clear(System.Drawing.Color.White)                    '背景

            Dim ResultFont As New System.Drawing.Font(msFont, miFontSize)
            Dim Rect As New System.Drawing.Rectangle(0, 0, bm.Width, bm.Height)
            '图形混色
            Dim LGB As New System.Drawing.Drawing2D.LinearGradientBrush(Rect, System.Drawing.Color.Blue, System.Drawing.Color.Purple, 1.2F, True)

            g.DrawString(msCode, ResultFont, LGB, 2, 2)          '绘制过程
            LGB.Dispose()
            ResultFont.Dispose()

            Dim BorderPen As New System.Drawing.Pen(System.Drawing.Color.SaddleBrown)
            g.DrawRectangle(BorderPen, 0, 0, bm.Width - 1, bm.Height - 1)      '绘制边框
            BorderPen.Dispose()

            Dim ms As New System.IO.MemoryStream()
            bm.Save(ms, System.Drawing.Imaging.ImageFormat.Gif)
            ms.Position = 0

            Dim btImg As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
            ms = Nothing
            g.DrawImage(btImg, 2, 2, miWidth, miHeight)
            mImg = btImg
        Catch ex As Exception
            miErrNumber = -2
            msErrDescription = ex.Message
            g.Dispose()
            bm.Dispose()
            Return False
        End Try

        g.Dispose()
        bm.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' 根据当前设置返回随机验证码
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Private Shared Function GetRandomCode() As String
        Dim RandomCode As String = ""
        Dim i As Integer
        Dim Rad As New System.Security.Cryptography.RNGCryptoServiceProvider()
        Dim RadBytes(3) As Byte
        Dim RadChar As String = ""
        Select Case miCharMode
            Case 1  '1为数字
                RadChar = "0123456789"
            Case 2  '2为字母
                RadChar = "abcdefghijkmnpqrstuvwyzABCDEFGHJKLMNPQRSTUVWYZ"
            Case Else
                RadChar = "0123456789abcdefghijkmnpqrstuvwyzABCDEFGHJKLMNPQRSTUVWYZ"
        End Select

        For i = 1 To miCharNum                  '逐一生成
            Rad.GetBytes(RadBytes)
            RandomCode &= RadChar.Substring(CInt(BitConverter.ToUInt32(RadBytes, 0) Mod CUInt(RadChar.Length)), 1)
        Next
        Rad.Dispose()
        Return RandomCode
    End Function

    ''' <summary>
    ''' 校验验证码
    ''' </summary>
    ''' <param name="vfcode">用户输入</param>
    ''' <param name="imgcode">图片验证码</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetVerity(ByVal vfcode As String, ByVal imgcode As String) As Boolean
        If miVerityMode.Equals(0) Then
            imgcode = imgcode.ToUpper
            vfcode = vfcode.ToUpper
        End If
        If vfcode.Equals(imgcode) Then
            Return True
        End If
        Return False
    End Function
End Class
