' Holds one error state (number, description, source) that callers fill from COM exceptions, other
' ICesError objects, late-bound objects exposing errNumber and errDescription, or raw values. The
' CheckExecIsOk overloads test a result and copy any nonzero error into this instance, so calls
' can be chained and the last failure read afterward. A number of zero means no error throughout,
' and Reset returns to that state.
Imports System.Runtime.InteropServices

Public Class CesError
	Implements ICesError

	Protected m_sErrDesc As String

	Protected m_lErrNumber As Integer

	Protected m_sSource As String

	Public ReadOnly Property errNumber As Integer Implements ICesError.errNumber
		Get
			Return m_lErrNumber
		End Get
	End Property

	Public ReadOnly Property errDescription As String Implements ICesError.errDescription
		Get
			Return m_sErrDesc
		End Get
	End Property

	Public ReadOnly Property source As String Implements ICesError.source
		Get
			Return m_sSource
		End Get
	End Property

	Public Sub New()
		m_sErrDesc = ""
		m_lErrNumber = 0
		m_sSource = ""
	End Sub

	Public Sub Reset()
		m_sErrDesc = ""
		m_lErrNumber = 0
		m_sSource = ""
	End Sub

	Public Function CheckExecIsOk(errNum As Integer, errDesc As String, Optional source As String = "") As Boolean
		' A zero number returns True without clearing the state, so an earlier error stays until
		' Reset is called.
		If errNum <> 0 Then
			Me.SetError(errNum, errDesc, source)
			Return False
		End If
		Return True
	End Function

	Public Function CheckExecIsOk(CESComObj As Object, Optional source As String = "") As Boolean
		' Access here is late-bound: any object exposing errNumber and errDescription works, and a
		' missing member fails at run time.
		If CESComObj.errNumber <> 0 Then
			Me.SetError(CInt(CESComObj.errNumber), CStr(CESComObj.errDescription), source)
			Return False
		End If
		Return True
	End Function

	Public Function CheckExecIsOk(CESErr As ICesError) As Boolean
		If CESErr.errNumber <> 0 Then
			Me.SetError(CESErr)
			Return False
		End If
		Return True
	End Function

	Public Sub SetError(e As COMException)
		' ErrorCode holds the HRESULT, which is nonzero for failures, so HasError reports it.
		m_lErrNumber = e.ErrorCode
		m_sErrDesc = e.Message
		m_sSource = e.Source
	End Sub

	Public Sub SetError(CESErr As ICesError)
		Me.SetError(CESErr.errNumber, CESErr.errDescription, CESErr.source)
	End Sub

	Public Sub SetError(CESComObj As Object, Optional source As String = "")
		Me.SetError(CInt(CESComObj.errNumber), CStr(CESComObj.errDescription), source)
	End Sub

	Public Sub SetError(errNum As Integer, errDesc As String, Optional source As String = "")
		m_lErrNumber = errNum
		m_sErrDesc = errDesc
		' An empty source keeps the previous one, e.g. SetError(5, "x") after a source of "Db"
		' leaves the source as "Db".
		If Not String.IsNullOrEmpty(source) Then
			m_sSource = source
		End If
	End Sub

	Public Overrides Function ToString() As String Implements ICesError.ToString
		Return m_sErrDesc & "(" & m_lErrNumber.ToString() & ")"
	End Function

	Public Function IsOk() As Boolean Implements ICesError.IsOk
		Return m_lErrNumber = 0
	End Function

	Public Function HasError() As Boolean Implements ICesError.HasError
		Return Not (m_lErrNumber = 0)
	End Function

	Public Function GetErrMsg(errMsg As String, ParamArray params() As Object) As String
		Dim i As Integer = 0
		Dim uBParams As Integer = 0
		Dim pos As Integer = 0
		Dim ErrPattern As String = errMsg
		If IsArray(params) Then
			uBParams = UBound(params)
			' Each parameter fills the next "@" in order, so GetErrMsg("@ at @", "x", 3) gives "x
			' at 3". Extra parameters are dropped and extra markers stay.
			For i = 0 To uBParams
				pos = InStr(1, ErrPattern, "@")
				If pos <= 0 Then
					Exit For
				End If
				ErrPattern = CStr(Mid(ErrPattern, 1, pos - 1) & params(i) & Mid(ErrPattern, pos + 1))
			Next
		End If
		GetErrMsg = ErrPattern
	End Function
End Class
