' Loads collections of DmDoc objects from the database through CoDBCommonLib recordsets, using SQL
' text taken from the Strings2 string table. Each loader clears the collection and binds
' parameters into a cESParams. It then runs the query, either paged through QueryPager or directly
' through m_oDba, and builds one DmDoc per row with SetPropFromRs. It can then ask every document
' to refresh its local information. GetAll is driven by the shared m_filters and m_orderBys state,
' and the single-purpose GetAll wrappers reset m_filters to one entry before delegating to it,
' while FindAll is driven by findCond instead. When an exception is caught, the loaders record it
' in m_err and return False.
Imports CoDBCommonLib
Imports ESCommon
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports StringTable
Imports QueryHelpers

Namespace SeldaNix
''' <summary>
''' Stores DmDoc items in the base collection, which GetDocLocalInfo walks as m_oList. The filter,
''' order-by and find-condition fields below keep their contents between calls, so a later GetAll or
''' FindAll reuses whatever they still hold.
''' </summary>
Public Class DmDocs : Inherits BaseDocumentCollection(Of DmDoc)
    ''' <summary>
    ''' Read only by GetAll, where each entry binds one parameter and may choose a join fragment.
    ''' Every wrapper loader clears it and adds exactly one entry, and that entry stays here after
    ''' the call returns.
    ''' </summary>
    Private m_filters As New BoFilters(Of CESENUM_DMDOCS_FILTER)
    ''' <summary>
    ''' Turned into ordering text by GetOrderByClause. GetAll always uses it; the paged loaders use
    ''' it only when the caller passes no orderBy string.
    ''' </summary>
    Private m_orderBys As New BoOrderBys(Of CESENUM_DMDOCS_ORDERBY_FLD)
    ''' <summary>
    ''' Search criteria read only by FindAll. The setter replaces the whole object rather than
    ''' copying fields into it.
    ''' </summary>
    Private m_findCond As New FindCond

#Region "Properties"
    ''' <summary>
    ''' Các tieu chi loc truoc khi di tim
    ''' Chi co tac dung khi goi cac ham Getall**
    ''' </summary>
    Public ReadOnly Property filters() As BoFilters(Of CESENUM_DMDOCS_FILTER)
        Get

            Return m_filters
        End Get
    End Property
    Public ReadOnly Property orderBys() As BoOrderBys(Of CESENUM_DMDOCS_ORDERBY_FLD)
        Get
            Return m_orderBys
        End Get
    End Property

    Public Property findCond() As FindCond
        Get
            Return m_findCond
        End Get
        Set(ByVal Value As FindCond)
            m_findCond = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Passes only the key-lookup flag to the base collection; this overload supplies no connection
    ''' state of its own.
    ''' </summary>
    Public Sub New(Optional ByVal canFindByKey As Boolean = False)
        MyBase.New(canFindByKey)
    End Sub

    ''' <summary>
    ''' Create a new instance of DmDocs
    ''' </summary>
    ''' <param name="canFindByKey">TRUE if cache khi lam viec voi BO nay</param>
    Public Sub New(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "", Optional ByVal canFindByKey As Boolean = False)
        ' Forwards the connection state, optional other database name and key-lookup flag to the
        ' base class. The loaders later hand m_oConnState to each DmDoc they create.
        MyBase.New(connState, otherDb, canFindByKey)
    End Sub

    ''' <summary>
    ''' Lay tat ca cac Doc trong folderId
    ''' </summary>
    ''' <param name="userId">Id ng thao tac</param>
    Public Function GetAllInFolderIncludeSubDir(ByVal folderId As Int32, ByVal userId As Int32, ByVal dataFilter As String, Optional ByVal pageSize As Int32 = 0, Optional ByVal pageIndex As Int32 = 1, Optional ByRef orderBy As String = "", Optional ByVal sortMode As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None, Optional ByRef rowCount As Integer = 0, Optional ByVal getDocLocalInfo As Boolean = True) As Boolean
        ' Paged overload that ignores m_filters: folderId goes into parameter slot 0 and userId
        ' into slot 1 of fixed SQL from the string table. QueryPager receives pageSize, pageIndex
        ' and the ByRef rowCount. Unlike the short overload further down, it defaults
        ' getDocLocalInfo to True.
        m_err.Reset()
        Try
            ' Clearing first means earlier contents are gone even if the query fails afterward.
            Me.Clear()
            Dim oRs As CoDBCommonLib.IESRecordset
            Dim oParams As CoDBCommonLib.cESParams
            oParams = New CoDBCommonLib.cESParamsClass
            Dim sSQL As String
            sSQL = Strings2.GetString(13618)
            '2. Gan tham so cho cau lenh SQL
            '2.1. Folder Id
            oParams.SetInt(0, Strings2.GetString(13990), folderId)
            '2.2. User Id
            oParams.SetInt(1, Strings2.GetString(14012), userId)

            'Add order by condition
            Dim sOrderBy As String
            sOrderBy = ""
            ' An explicit orderBy string wins and gets sortMode applied by
            ' QueryPager.AppendSortOrder. Otherwise the m_orderBys list is used, and when both are
            ' empty no ordering text is added.
            If Not String.IsNullOrEmpty(orderBy) Then
                sOrderBy = QueryPager.AppendSortOrder(orderBy, sortMode)
            Else
                sOrderBy = Me.GetOrderByClause()
            End If
            If Not String.IsNullOrEmpty(sOrderBy) Then
                ' The string-table fragment is appended only together with non-empty ordering
                ' text, so the SQL never ends with that fragment alone.
                sSQL &= Strings2.GetString(14030) & sOrderBy
            End If

            'Execute
            oRs = QueryPager.GetPagedRecordset(sSQL, oParams, pageSize, pageIndex, rowCount, m_oDba)
            ' Checks the accessor's status right after the query; on failure m_err holds the
            ' details and the recordset is never read.
            If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then Return False

            ' No matching rows counts as success and leaves the collection empty.
            If oRs.eof Then
                Return True
            End If
            Dim c As DmDoc
            c = Nothing
            While Not oRs.eof
                ' Each row gets its own DmDoc bound to this collection's connection state, filled
                ' from the current row before MoveNext advances.
                c = New DmDoc(m_oConnState)
                'Set doi tuong tu RS
                c.SetPropFromRs(oRs)
                Me.Add(c)
                oRs.MoveNext()
            End While

            'Lay thong tin cuc bo cua file tho
            If getDocLocalInfo Then
                ' Local info is loaded only after every row is added. If it fails, the collection
                ' stays filled but the method returns False.
                If Not Me.GetDocLocalInfo() Then
                    Return False
                End If
            End If
            Return True
        Catch ex As COMException
            ' COM errors keep their own details; any other exception is recorded with code 20420
            ' and its message.
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lay tat ca doc phu hop voi nhung dieu kien loc
    ''' </summary>
    Public Function GetAll(Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Builds its query from m_filters. With no join fragment it calls m_oDba.SelectTable with
        ' fixed table and column strings; otherwise it runs assembled SQL through ExecQuery. There
        ' is no paging, so every matching row is loaded, and getDocLocalInfo defaults to False.
        Try
            m_err.Reset()
            Me.Clear()
            Dim oRs As CoDBCommonLib.IESRecordset
            Dim oParams As CoDBCommonLib.cESParams
            oParams = New CoDBCommonLib.cESParamsClass
            Dim sJoinTable, sOrderBy As String
            Dim i, nParamIndex As Int32
            sJoinTable = ""
            ' Starts at -1 and is incremented once before the loop, so every filter in the loop
            ' binds at slot 0.
            nParamIndex = -1
            If Me.m_filters.count > 0 Then
                nParamIndex += 1
                For i = 0 To Me.m_filters.count - 1
                    ' Repository and folder filters only bind a parameter. The other cases also
                    ' set sJoinTable, and each assignment replaces the previous one, so the last
                    ' such filter in the list decides the join.
                    Select Case Me.m_filters.Item(i).filterType
                        Case CESENUM_DMDOCS_FILTER.kFilterRepositoryId
                            oParams.SetInt(nParamIndex, Strings2.GetString(14054), CType(Me.m_filters.Item(i).Value, Int32))
                        Case CESENUM_DMDOCS_FILTER.kFilterFolderId
                            oParams.SetInt(nParamIndex, Strings2.GetString(14084), CType(Me.m_filters.Item(i).Value, Int32))
                        Case CESENUM_DMDOCS_FILTER.kFilterFolderIdIncludeSubDir
                            sJoinTable = Strings2.GetString(14106)
                            ' This filter binds its value as text, so the stored value is
                            ' converted with CType to String even when an integer folder id was
                            ' added.
                            oParams.SetText(nParamIndex, Strings2.GetString(14158), CType(Me.m_filters.Item(i).Value, String))
                        Case CESENUM_DMDOCS_FILTER.kFilterRcIdBeLinked
                            sJoinTable = Strings2.GetString(14176)
                            oParams.SetText(nParamIndex, Strings2.GetString(14328), CType(Me.m_filters.Item(i).Value, String))
                        Case CESENUM_DMDOCS_FILTER.kFilterDocIds
                            sJoinTable = Strings2.GetString(14342)
                            oParams.SetText(nParamIndex, Strings2.GetString(14454), CType(Me.m_filters.Item(i).Value, String))
                        Case CESENUM_DMDOCS_FILTER.kFilterDocIdGetLinkDocs
                            sJoinTable = Strings2.GetString(14470)
                            oParams.SetInt(nParamIndex, Strings2.GetString(14676), CType(Me.m_filters.Item(i).Value, Int32))
                        Case CESENUM_DMDOCS_FILTER.kFilterDocIdGetDependDocs
                            sJoinTable = Strings2.GetString(14692)
                            oParams.SetInt(nParamIndex, Strings2.GetString(14898), CType(Me.m_filters.Item(i).Value, Int32))
                        Case CESENUM_DMDOCS_FILTER.kFilterDocIdGetBeDependDocs
                            sJoinTable = Strings2.GetString(14914)
                            oParams.SetInt(nParamIndex, Strings2.GetString(15120), CType(Me.m_filters.Item(i).Value, Int32))
                    End Select
                Next i
            End If

            'Add order by condition
            sOrderBy = Me.GetOrderByClause()
            ' An empty sJoinTable means only plain filters were given, so the simpler table select
            ' is used and receives the order text directly.
            If String.IsNullOrEmpty(sJoinTable) Then
                oRs = Me.m_oDba.SelectTable(Strings2.GetString(15136), Strings2.GetString(15160), oParams, sOrderBy)
            Else
                Dim sSQL As String
                sSQL = Strings2.GetString(15166) & sJoinTable
                If Not String.IsNullOrEmpty(sOrderBy) Then
                    ' As in the paged loaders, the order fragment is appended only when the order
                    ' text is non-empty.
                    sSQL &= Strings2.GetString(15236) & sOrderBy
                End If
                oRs = m_oDba.ExecQuery(sSQL, oParams)
            End If

            ' Both query paths share this status check, so a failure in either returns False
            ' before the recordset is touched.
            If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then Return False

            If oRs.eof Then
                Return True
            End If
            Dim oDoc As DmDoc
            oDoc = Nothing
            While Not oRs.eof
                oDoc = New DmDoc(m_oConnState)
                'Set doi tuong tu RS
                oDoc.SetPropFromRs(oRs)
                Me.Add(oDoc)
                oRs.MoveNext()
            End While

            'Lay thong tin cuc bo cua file tho
            If getDocLocalInfo Then
                If Not Me.GetDocLocalInfo() Then
                    Return False
                End If
            End If
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Tim tat ca cac Dm theo dieu kien
    ''' </summary>
    Public Function FindAll(Optional ByVal pageSize As Int32 = 0, Optional ByVal pageIndex As Int32 = 1, Optional ByRef orderBy As String = "", Optional ByVal sortMode As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None, Optional ByRef rowCount As Integer = 0, Optional ByVal getDocLocalInfo As Boolean = True) As Boolean

        ' Search driven by findCond rather than m_filters. The condition text is built in three
        ' parts: a user-id condition, sWhere for the optional field conditions, and wordWhere for
        ' the check-in message. Parameters are added in the same order as their fragments. Paging
        ' and ordering follow the folder loader.
        Try
            m_err.Reset()
            Me.Clear()
            Dim oParams As New cESParams

            Dim sWhere, sSQLFindCond As String
            Dim nParamIndex As Int32

            sWhere = ""
            sSQLFindCond = ""
            Dim wordWhere As String = ""

            ' Slots are taken by pre-increment from -1. Example: user id takes 0 and the DM
            ' condition always takes 1; with Folder and DocName set, Folder takes 2 and DocName 3,
            ' and an unset field takes no slot, so later ones move down.
            nParamIndex = -1
            'user id
            sSQLFindCond = Strings2.GetString(15260)
            nParamIndex += 1
            oParams.SetInt(nParamIndex, Strings2.GetString(15518), Me.findCond.UserId)


            ' When DMId is 0 a different fragment is used, but 0 is still bound, so slot 1 is
            ' always occupied.
            If Me.findCond.DMId <> 0 Then
                sWhere &= Strings2.GetString(15546)
                nParamIndex += 1
                oParams.SetInt(nParamIndex, Strings2.GetString(15594), Me.findCond.DMId)
            Else
                sWhere &= Strings2.GetString(15624)

                nParamIndex += 1
                oParams.SetInt(nParamIndex, Strings2.GetString(15672), 0)
            End If

            If Me.findCond.Folder <> "" Then
                sWhere &= Strings2.GetString(15702)
                ' A value that already starts or ends with the marker string from the table is
                ' bound unchanged; otherwise it is wrapped with a prefix and suffix from the
                ' table. DocName, FileName, CheckInName and CheckInMes repeat the same pattern.
                If (Me.findCond.Folder.StartsWith(Strings2.GetString(15748))) Or (Me.findCond.Folder.EndsWith(Strings2.GetString(15754))) Then
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(15760), Me.findCond.Folder)
                Else
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(15782), Strings2.GetString(15804) & Me.findCond.Folder & Strings2.GetString(15810))
                End If
            End If

            ' Each optional text condition is skipped entirely when its value is the empty string,
            ' adding neither SQL text nor a parameter.
            If Me.findCond.DocName <> "" Then
                sWhere &= Strings2.GetString(15816)
                If (Me.findCond.DocName.StartsWith(Strings2.GetString(15860))) Or (Me.findCond.DocName.EndsWith(Strings2.GetString(15866))) Then
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(15872), Me.findCond.DocName)
                Else
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(15892), Strings2.GetString(15912) & Me.findCond.DocName & Strings2.GetString(15918))
                End If
            End If

            If Me.findCond.FileName <> "" Then
                sWhere &= Strings2.GetString(15924)
                If (Me.findCond.FileName.StartsWith(Strings2.GetString(15978))) Or (Me.findCond.FileName.EndsWith(Strings2.GetString(15984))) Then
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(15990), Me.findCond.FileName)
                Else
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(16020), Strings2.GetString(16050) & Me.findCond.FileName & Strings2.GetString(16056))
                End If
            End If

            If Me.findCond.CheckInName <> "" Then
                sWhere &= Strings2.GetString(16062)
                If (Me.findCond.CheckInName.StartsWith(Strings2.GetString(16116))) Or (Me.findCond.CheckInName.EndsWith(Strings2.GetString(16122))) Then
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(16128), Me.findCond.CheckInName)
                Else
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(16158), Strings2.GetString(16188) & Me.findCond.CheckInName & Strings2.GetString(16194))
                End If
            End If

            ' The date range applies only when BeginTime and EndTime differ, so equal values mean
            ' no date filter. When it applies it takes two consecutive slots, begin then end.
            If Me.findCond.BeginTime <> Me.findCond.EndTime Then
                sWhere &= Strings2.GetString(16200)
                nParamIndex += 1
                oParams.SetDate(nParamIndex, Strings2.GetString(16270), Me.findCond.BeginTime)

                nParamIndex += 1
                oParams.SetDate(nParamIndex, Strings2.GetString(16298), Me.findCond.EndTime)

            End If

            ' The check-in message condition goes into wordWhere, which is placed after all sWhere
            ' conditions. Its parameter is therefore bound last.
            If Me.findCond.CheckInMes <> "" Then
                wordWhere &= Strings2.GetString(16326)
                If (Me.findCond.CheckInMes.StartsWith(Strings2.GetString(16538))) Or (Me.findCond.CheckInMes.EndsWith(Strings2.GetString(16544))) Then
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(16550), Me.findCond.CheckInMes)
                Else
                    nParamIndex += 1
                    oParams.SetText(nParamIndex, Strings2.GetString(16568), Strings2.GetString(16586) & Me.findCond.CheckInMes & Strings2.GetString(16592))
                End If
            End If

            Dim sSQL As String
            ' Final text is the base query, then the user condition, the field conditions and the
            ' message condition. This concatenation order matches the slot numbering above.
            sSQL = Strings2.GetString(16598) & sSQLFindCond & sWhere & wordWhere

            'Add order by condition
            Dim sOrderBy As String
            sOrderBy = ""
            ' Same precedence as the folder loader: an explicit orderBy with sortMode first,
            ' otherwise m_orderBys, otherwise no ordering.
            If Not String.IsNullOrEmpty(orderBy) Then
                sOrderBy = QueryPager.AppendSortOrder(orderBy, sortMode)
            Else
                sOrderBy = Me.GetOrderByClause()
            End If
            If Not String.IsNullOrEmpty(sOrderBy) Then
                sSQL &= Strings2.GetString(16672) & sOrderBy
            End If

            'Execute
            Dim oRs As IESRecordset = QueryPager.GetPagedRecordset(sSQL, oParams, pageSize, pageIndex, rowCount, m_oDba)
            If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then Return False

            ' An empty page or no match returns True with an empty collection.
            If oRs.eof Then
                Return True
            End If
            Dim oDoc As DmDoc
            oDoc = Nothing
            While Not oRs.eof
                oDoc = New DmDoc(m_oConnState)
                'Set doi tuong tu RS
                oDoc.SetPropFromRs(oRs)
                Me.Add(oDoc)
                oRs.MoveNext()
            End While

            'Lay thong tin cuc bo cua file tho
            If getDocLocalInfo Then
                ' A failed local-info refresh leaves the rows loaded but reports False.
                If Not Me.GetDocLocalInfo() Then
                    Return False
                End If
            End If
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function


    Public Function GetAllInFolder(ByVal folderId As Int32, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Replaces any existing filters with a single kFilterFolderId entry and delegates to
        ' GetAll. Filters set by callers beforehand are lost, and this one remains in m_filters
        ' afterward.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterFolderId, folderId)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function
    Public Function GetAllInRepository(ByVal repositoryId As Int32, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Same pattern with kFilterRepositoryId, which binds a parameter without a join fragment.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterRepositoryId, repositoryId)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function
    Public Function GetAllInFolderIncludeSubDir(ByVal folderId As Int32, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Short overload: no user id or paging. It uses kFilterFolderIdIncludeSubDir, which sends
        ' GetAll down the join path with the folder id bound as text.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterFolderIdIncludeSubDir, folderId)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function
    Public Function GetAllLinkToRc(ByVal rcId As String, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Uses kFilterRcIdBeLinked, so GetAll takes the join path with rcId bound as text.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterRcIdBeLinked, rcId)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function
    Public Function GetAllByDocIds(ByVal docIds As String, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Uses kFilterDocIds; the whole docIds string is bound as one text parameter on the join
        ' path.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterDocIds, docIds)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lay cac thong tin cuc bo cua cac file tho (khong thay doi)
    ''' </summary>
    Public Function GetDocLocalInfo() As Boolean
        ' Calls RefreshLocalInfo on each loaded document in list order and stops at the first
        ' failure, copying that document's error into m_err with CheckExecIsOk. Documents after it
        ' are not refreshed. An empty collection succeeds at once, and unexpected exceptions use
        ' code 20421 rather than 20420.
        Try
            m_err.Reset()
            If Me.count = 0 Then
                Return True
            End If
            For Each oDoc As DmDoc In m_oList
                If Not oDoc.RefreshLocalInfo() Then
                    m_err.CheckExecIsOk(oDoc)
                    Return False
                End If
            Next oDoc
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20421, ex.Message)
        End Try
        Return False
    End Function
    '-------------------------------------------------------------------------------------------
    ' Purpose: Lay cac file tho phu thuoc vao mot file tho
    '-------------------------------------------------------------------------------------------
    Public Function GetAllBeLinked(ByVal docId As Int32, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Uses kFilterDocIdGetLinkDocs with docId bound as an integer on the join path, replacing
        ' any existing filters.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterDocIdGetLinkDocs, docId)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function
    '-------------------------------------------------------------------------------------------
    ' Purpose: Lay cac file tho duoc phu thuoc vao mot file tho
    '-------------------------------------------------------------------------------------------
    Public Function GetAllBeDepended(ByVal docId As Int32, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Uses kFilterDocIdGetDependDocs with docId bound as an integer on the join path.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterDocIdGetDependDocs, docId)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function
    '-------------------------------------------------------------------------------------------
    ' Purpose: Lay cac file tho cha (co lien ket phu thuoc) cua mot file tho
    '-------------------------------------------------------------------------------------------
    Public Function GetAllDepend(ByVal docId As Int32, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Uses kFilterDocIdGetBeDependDocs with docId bound as an integer on the join path.
        Try
            m_err.Reset()
            Me.m_filters.Clear()
            Me.m_filters.Add(CESENUM_DMDOCS_FILTER.kFilterDocIdGetBeDependDocs, docId)
            Return Me.GetAll(getDocLocalInfo)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20420, ex.Message)
        End Try
        Return False
    End Function

    ' Common Functions
    Private Function GetOrderByClause() As String
        ' An empty result means no ordering, and every caller checks for that before appending the
        ' order fragment.
        If Me.m_orderBys.count = 0 Then
            Return ""
        End If

        Dim sSQL, sOrderBy, sOrder As String, nIndex As Int32, saOrderFld() As String
        sSQL = ""
        sOrderBy = ""
        ' The six field texts are indexed by the numeric value of orderByFld, so that value must
        ' be 0 to 5. Any other value raises IndexOutOfRangeException, which ends up in the calling
        ' loader's Catch.
        saOrderFld = New String() {Strings2.GetString(16696), Strings2.GetString(16712), Strings2.GetString(16732), Strings2.GetString(16752), Strings2.GetString(16780), Strings2.GetString(16798)}
        For nIndex = 0 To Me.m_orderBys.count - 1
            With Me.m_orderBys.Item(nIndex)
                sOrderBy = saOrderFld(CInt(.orderByFld))
                ' Descending entries get an extra suffix from the table, while ascending ones use
                ' the field text alone. Each result is combined into sSQL by PubFunc.AppItemToList
                ' in m_orderBys order.
                sOrder = sOrderBy & CType(IIf(.isDesc, Strings2.GetString(16816), ""), String)
            End With
            PubFunc.AppItemToList(sOrder, sSQL, Strings2.GetString(16830))
        Next nIndex
        Return sSQL
    End Function
End Class
End Namespace
