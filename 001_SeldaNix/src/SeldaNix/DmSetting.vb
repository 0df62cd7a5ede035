' Keeps the WorkDir setting in an XML file named DmSetting.ini under the bin folder of the
' application directory. GetWorkDir and SetWorkDir reset the error state and then call the loader
' or the saver. Both first make sure the file exists, writing an empty props root if it does not,
' then load it with XmlResolver cleared and look for a props element below the root. Values move
' by late binding: loading assigns each stored prop through CallByName Let, and saving reads each
' name in mstrArrProps through CallByName Get. Failures are recorded in m_err instead of being
' thrown.
Namespace SeldaNix
  ''' <summary>
  ''' DM模块设置类
  ''' </summary>
  Public Class DmSetting
    ''' <summary>
    ''' 错误对象，来自于ES_Message
    ''' </summary>
    Protected m_err As CesError

    ''' <summary>
    ''' 文件位置
    ''' </summary>
    Dim m_FileLoc As String = My.Application.Info.DirectoryPath & "\bin\DmSetting.ini"

    ''' <summary>
    ''' 设置项
    ''' </summary>
    Private Const cstrProps As String = "props"
    ''' <summary>
    ''' 设置项
    ''' </summary>
    Private Const cstrProp As String = "prop"
    ''' <summary>
    ''' 设置项
    ''' </summary>
    Private Const cstrName As String = "name"
    ''' <summary>
    ''' 设置项
    ''' </summary>
    Private Const cstrV As String = "v"

    ''' <summary>
    ''' 要保存的属性数组
    ''' </summary>
    Dim mstrArrProps() As String = {"WorkDir"}


    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks>实现初始参数值的设置</remarks>
    Public Sub New()
      ' The error object is created here so every method can reset and set it.
      m_err = New CesError
    End Sub

    ''' <summary>
    ''' 所发生的最后一个错误
    ''' </summary>
    ''' <value>只读</value>
    ''' <returns>所发生的最后一个错误，包含错误号、错误描述和错误来源</returns>
    ''' <remarks>可作为该对象的默认属性。该属性只读</remarks>
    Public ReadOnly Property [Error]() As ICesError
      Get
        Return m_err
      End Get
    End Property

    ''' <summary>
    ''' 错误号
    ''' </summary>
    ''' <value>只读，整数</value>
    ''' <returns>所发生的最后一个错误的错误号，包含于err对象中</returns>
    ''' <remarks>可作为该对象的默认属性。该属性只读</remarks>
    Public ReadOnly Property errNumber() As Integer
      Get
        Return m_err.errNumber
      End Get
    End Property

    ''' <summary>
    ''' 错误描述
    ''' </summary>
    ''' <value>只读，字符串</value>
    ''' <returns>所发生的最后一个错误的错误描述，包含于err对象中</returns>
    ''' <remarks>可作为该对象的默认属性。该属性只读</remarks>
    Public ReadOnly Property errDescription() As String
      Get
        Return m_err.errDescription
      End Get
    End Property


    ''' <summary>
    ''' 错误来源
    ''' </summary>
    ''' <value>只读，字符串</value>
    ''' <returns>所发生的最后一个错误的错误来源</returns>
    ''' <remarks>可作为该对象的默认属性。该属性只读</remarks>
    Public ReadOnly Property source() As String
      Get
        Return m_err.source
      End Get
    End Property

    ''' <summary>
    ''' This backing field is also what the late-bound Let and Get calls reach, because "WorkDir"
    ''' binds to the workDir property by VB's case-insensitive name lookup.
    ''' </summary>
    Dim mstrWorkDir As String

    ''' <summary>
    ''' 标准的工作目录
    ''' </summary>
    ''' <value>字符串</value>
    ''' <returns>标准的工作目录</returns>
    ''' <remarks>可作为该对象的默认属性</remarks>
    Public Property workDir() As String
      Get
        Return mstrWorkDir
      End Get
      Set(ByVal v As String)
        mstrWorkDir = v
      End Set
    End Property

    ''' <summary>
    ''' 获取设置
    ''' </summary>
    Public Function GetWorkDir() As String
      '重置错误信息
      m_err.Reset()

      '读取所有属性
      mfbolLoad()

      ' The field is returned even when loading failed, so callers must check errNumber or Error
      ' to tell a failed load from an unset value.
      Return mstrWorkDir
    End Function

    ''' <summary>
    ''' 保存设置
    ''' </summary>
    Public Function SetWorkDir(ByVal v As String) As Boolean
      '重置错误信息
      m_err.Reset()

      ' The new value is kept in memory even if the save below fails.
      mstrWorkDir = v

      Return mfbolSave()
    End Function

    ''' <summary>
    ''' 初始化配置文件
    ''' </summary>
    Private Function mfstrInitFileLoc() As String
      Try
        '初始化
        If Not My.Computer.FileSystem.FileExists(m_FileLoc) Then
          ' A missing file is created holding only an empty props element as its root, and
          ' WriteAllText with False replaces any content; an existing file is left as it is.
          Dim objXmlDoc As New Xml.XmlDocument, objStgXmlEle As Xml.XmlElement
          objStgXmlEle = objXmlDoc.CreateElement(cstrProps)

          My.Computer.FileSystem.WriteAllText(m_FileLoc, objStgXmlEle.OuterXml, False)
        End If
      Catch ex As Runtime.InteropServices.COMException
        m_err.SetError(ex)
      Catch ex As Exception
        m_err.SetError(20601, ex.Message)
      End Try

      ' The path is returned even if creating the file failed, so the Load that follows raises the
      ' failure.
      Return m_FileLoc
    End Function


    ''' <summary>
    ''' 装载配置文件
    ''' </summary>
    Private Function mfbolLoad() As Boolean
      Try
        Dim objXmlDoc As String = mfstrInitFileLoc()
        Dim objXmlDocument As New Xml.XmlDocument
        ' Clearing XmlResolver stops Load from fetching external resources, such as DTDs, that the
        ' file references.
        objXmlDocument.XmlResolver = Nothing
        objXmlDocument.Load(objXmlDoc)
        '要保存的配置项
        Dim objStgXmlEle As Xml.XmlElement = _mfobjGetProps(objXmlDocument)
        ' The lookup is for a props element below the root, so a freshly created file, whose root
        ' is itself props, gives Nothing and loading succeeds with nothing set.
        If objStgXmlEle Is Nothing Then Return True
        '要保存的通用设置
        Dim objNodes As Xml.XmlNodeList = objStgXmlEle.GetElementsByTagName(cstrProp)
        If objNodes.Count = 0 Then Return True
        ' Each prop's name attribute picks a property of this instance and its v attribute is
        ' assigned to it; a name with no matching property throws, which ends as error 20601 after
        ' any earlier props were already set.
        For Each obj As Xml.XmlElement In objNodes
          '调用本实例的属性赋值操作
          CallByName(Me, obj.GetAttribute(cstrName), CallType.Let, obj.GetAttribute(cstrV))
        Next
        Return True
      Catch ex As Runtime.InteropServices.COMException
        m_err.SetError(ex)
      Catch ex As Exception
        m_err.SetError(20601, ex.Message)
      End Try
      Return False
    End Function

    ''' <summary>
    ''' 保存配置文件
    ''' </summary>
    Private Function mfbolSave() As Boolean
      Try
        Dim objXmlDoc As String = mfstrInitFileLoc()
        Dim objXmlDocument As New Xml.XmlDocument
        objXmlDocument.XmlResolver = Nothing
        objXmlDocument.Load(objXmlDoc)
        '要保存的配置项
        Dim objStgXmlEle As Xml.XmlElement = _mfobjGetProps(objXmlDocument)
        Dim objXmlEle As Xml.XmlElement
        If objStgXmlEle Is Nothing Then
          '如果不存在，创建一个
          objXmlEle = objXmlDocument.DocumentElement.SelectSingleNode(cstrProps)
          If objXmlEle Is Nothing Then
            objXmlEle = objXmlDocument.CreateElement(cstrProps)
            objXmlDocument.DocumentElement.AppendChild(objXmlEle)
          End If
          objStgXmlEle = objXmlEle
        Else
          ' An existing section is emptied, so entries for names not in mstrArrProps are dropped
          ' on every save.
          objStgXmlEle.RemoveAll()
        End If
        For intI As Integer = 0 To mstrArrProps.Length - 1
          '创建一个新的prop节点
          objXmlEle = objXmlDocument.CreateElement(cstrProp)
          objStgXmlEle.AppendChild(objXmlEle)
          '设置新节点的属性和属性值
          objXmlEle.SetAttribute(cstrName, mstrArrProps(intI))
          objXmlEle.SetAttribute(cstrV, CStr(CallByName(Me, mstrArrProps(intI), CallType.Get)))
        Next
        ' The document is written back to the same path it was loaded from.
        objXmlDocument.Save(objXmlDoc)
        '设置已经保存过设置的标志
        hadSetLocPath = True

        '成功
        Return True
      Catch ex As Runtime.InteropServices.COMException
        m_err.SetError(ex)
      Catch ex As Exception
        ' Save failures use code 20602, while file creation and loading both use 20601.
        m_err.SetError(20602, ex.Message)
      End Try

      Return False
    End Function

    '获取要保存的配置项
    Private Function _mfobjGetProps(ByVal objXmlDoc As Xml.XmlDocument) As Xml.XmlElement
      Return objXmlDoc.DocumentElement.SelectSingleNode(cstrProps)
    End Function

    ''' <summary>
    ''' This becomes True after a successful save by this instance and is never reset in this class.
    ''' </summary>
    Public hadSetLocPath As Boolean = False
  End Class
End Namespace
