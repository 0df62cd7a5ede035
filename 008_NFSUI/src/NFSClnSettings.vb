' Keeps per-user client settings in Settings.xml, under Settings/nfs/props[@user] as prop elements
' with name and v attributes. Values are moved between the file and the object's properties
' through CallByName, so the names in the file and in m_arrPropNames must match public property
' names. Load reads the file lazily and at most once after success, the Get method reads through
' it, and the Set method writes the whole user section back through Save. Failures do not throw to
' callers; they are stored in m_err and exposed through err, errNumber, errDescription and source,
' which each public call resets first.
Imports System.Xml
Public Class NFSClnSettings
    ''' <summary>
    ''' Holds the last error; only the Get and Set methods reset it, so the error properties
    ''' describe the most recent of those calls.
    ''' </summary>
    Protected m_err As CesError = New CesError()

    Public ReadOnly Property err() As ICesError
        Get
            Return m_err
        End Get
    End Property

    Public ReadOnly Property errNumber() As Integer
        Get
            Return m_err.errNumber
        End Get
    End Property

    Public ReadOnly Property errDescription() As String
        Get
            Return m_err.errDescription
        End Get
    End Property

    Public ReadOnly Property source() As String
        Get
            Return m_err.source
        End Get
    End Property

    ''' <summary>
    ''' A relative name, so the file is resolved against the process's current directory, not the
    ''' program's folder.
    ''' </summary>
    Private Const kSettingsXmlFile As String = "Settings.xml"

    Private Const kTagProps As String = "props"
    Private Const kTagProp As String = "prop"
    Private Const kAttName As String = "name"
    Private Const kAttV As String = "v"

    Private Const kCesErrNFSClnSettingFnSave As Integer = -164

    ''' <summary>
    ''' Properties that Save writes; each entry is passed to CallByName, which resolves member names
    ''' case-insensitively, so it reaches PromptBeforeOpenRemoteFile.
    ''' </summary>
    Private m_arrPropNames() As String = {"promptBeforeOpenRemoteFile"}

    ' has been loaded by this object
    Private m_bLoaded As Boolean = False

    Private m_sPromptBeforeOpenRemoteFile As String = "1"
    Private m_sUser As String = ""
    Public Sub New(ByVal user As String)
        m_sUser = user
    End Sub
    ''' <summary>
    ''' Empty or Nothing always becomes "1"; any other text is kept, and only exactly "1" counts as
    ''' prompting in GetPromptBeforeOpenRemoteFile.
    ''' </summary>
    Public Property PromptBeforeOpenRemoteFile() As String
        Get
            If String.IsNullOrEmpty(m_sPromptBeforeOpenRemoteFile) Then
                m_sPromptBeforeOpenRemoteFile = "1" '默认打开之前提示，一般用户可能会误删除文件
            End If
            Return m_sPromptBeforeOpenRemoteFile
        End Get
        Set(ByVal value As String)
            m_sPromptBeforeOpenRemoteFile = value
            If String.IsNullOrEmpty(m_sPromptBeforeOpenRemoteFile) Then
                m_sPromptBeforeOpenRemoteFile = "1"
            End If
        End Set
    End Property
    ''' <summary>
    ''' If Load fails, the in-memory value is still returned and the failure is left in err for the
    ''' caller to check.
    ''' </summary>
    Public Function GetPromptBeforeOpenRemoteFile() As Boolean
        m_err.Reset()
        Load()
        If String.IsNullOrEmpty(m_sPromptBeforeOpenRemoteFile) Then
            m_sPromptBeforeOpenRemoteFile = "1"
        End If

        Return (m_sPromptBeforeOpenRemoteFile = "1")
    End Function
    ''' <summary>
    ''' The value reaches the file only through Save, and the result is whether that save succeeded.
    ''' </summary>
    Public Function SetPromptBeforeOpenRemoteFile(ByVal v As Boolean) As Boolean
        m_err.Reset()
        m_sPromptBeforeOpenRemoteFile = IIf(v, "1", "0")
        If String.IsNullOrEmpty(m_sPromptBeforeOpenRemoteFile) Then
            m_sPromptBeforeOpenRemoteFile = "1"
        End If
        Return Save()
    End Function

    ''' <summary>
    ''' Creates the file with an empty Settings root when it is missing; the name is returned even
    ''' after an error, so the following XmlDocument.Load fails and is caught by the caller.
    ''' </summary>
    Private Function GetXmlFilePath() As String
        Try
            If (My.Computer.FileSystem.FileExists(kSettingsXmlFile) = False) Then
                Dim xmlDoc As XmlDocument = New XmlDocument()
                Dim xmlroot = xmlDoc.CreateElement("Settings")
                My.Computer.FileSystem.WriteAllText(kSettingsXmlFile, xmlroot.OuterXml, False)
            End If
        Catch ExpComErr As System.Runtime.InteropServices.COMException
            m_err.SetError(ExpComErr)
        Catch ExpSys As Exception
            m_err.SetError(kCesErrNFSClnSettingFnSave, ExpSys.Message, "")
        End Try
        Return kSettingsXmlFile
    End Function
    Private Function GetRoot(ByVal xml As XmlDocument) As XmlElement
        ' Returns Nothing when this user has no props element yet, which Load treats as defaults
        ' and Save as a request to create one.
        Return CType(xml.DocumentElement.SelectSingleNode("./nfs/props[@user='" & m_sUser & "']"), XmlElement)
    End Function

    ''' <summary>
    ''' m_bLoaded is set only after prop nodes have been applied, so a file without this user's
    ''' entries is read again on the next call.
    ''' </summary>
    Private Function Load() As Boolean
        Try
            If m_bLoaded Then
                Return True
            End If

            Dim xml As New XmlDocument()
            xml.Load(GetXmlFilePath())
            Dim r As XmlElement = GetRoot(xml)

            If r Is Nothing Then
                Return True
            End If

            Dim nodes As XmlNodeList = r.GetElementsByTagName(kTagProp)

            If nodes.Count = 0 Then
                Return True
            End If

            For Each elt As XmlElement In nodes
                ' Each prop's name attribute selects a property and CallType.Let runs its setter,
                ' so empty values are normalized to "1"; an unknown name throws and Load returns
                ' False.
                CallByName(Me, elt.GetAttribute(kAttName), CallType.Let, elt.GetAttribute(kAttV))
            Next

            m_bLoaded = True

            Return True
        Catch ExpComErr As System.Runtime.InteropServices.COMException
            m_err.SetError(ExpComErr)
            Return False
        Catch ExpSys As Exception
            m_err.SetError(kCesErrNFSClnSettingFnSave, ExpSys.Message, "")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds this user's section from the current property values, e.g. producing
    ''' &lt;nfs&gt;&lt;props user="u"&gt;&lt;prop name="promptBeforeOpenRemoteFile" v="0"
    ''' /&gt;&lt;/props&gt;&lt;/nfs&gt; inside Settings.
    ''' </summary>
    Private Function Save() As Boolean
        Try
            Dim xml As New XmlDocument()
            xml.Load(GetXmlFilePath())
            Dim r As XmlElement
            Dim se As XmlElement
            r = GetRoot(xml)

            If r Is Nothing Then
                se = CType(xml.DocumentElement.SelectSingleNode("./nfs"), XmlElement)
                If se Is Nothing Then
                    se = xml.CreateElement("nfs")
                    xml.DocumentElement.AppendChild(se)
                End If

                r = xml.CreateElement(kTagProps)
                r.SetAttribute("user", m_sUser)
                se.AppendChild(r)
            Else
                ' Clearing the existing element drops old prop entries, so the file ends up
                ' holding only the names in m_arrPropNames.
                r.InnerXml = ""
            End If

            Dim elt As XmlElement

            For i As Integer = 0 To m_arrPropNames.Length - 1
                elt = xml.CreateElement(kTagProp)
                r.AppendChild(elt)
                elt.SetAttribute(kAttName, m_arrPropNames(i))
                elt.SetAttribute(kAttV, CallByName(Me, m_arrPropNames(i), CallType.Get))
            Next

            xml.Save(kSettingsXmlFile)
            ' Marks the object as loaded so a later Load does not reread the file and replace the
            ' values just written.
            m_bLoaded = True

            Return True
        Catch ExpComErr As System.Runtime.InteropServices.COMException
            m_err.SetError(ExpComErr)
            Return False
        Catch ExpSys As Exception
            m_err.SetError(kCesErrNFSClnSettingFnSave, ExpSys.Message, "")
            Return False
        End Try
    End Function

End Class
