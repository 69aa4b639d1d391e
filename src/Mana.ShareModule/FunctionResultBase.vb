Imports System.Threading
Imports Mana.Contracts.Share
Imports Newtonsoft.Json

''' <summary>
''' Base for every result type. Only members marked JsonProperty are written to JSON: mResult,
''' mValue, mStatus and mInfo. The extend dictionary, custom data and sub items are not.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public MustInherit Class FunctionResultBase(Of TResult, TStatus, TValue)
    Implements IFunctionResult(Of TResult, TStatus, TValue)

    <JsonProperty>
    Public Property mResult As TResult Implements IFunctionResult(Of TResult, TStatus, TValue).mResult

    <JsonProperty>
    Public Property mStatus As TStatus Implements IFunctionResult(Of TResult, TStatus, TValue).mStatus

    <JsonProperty>
    Public Property mValue As TValue Implements IFunctionResult(Of TResult, TStatus, TValue).mValue

    <JsonProperty>
    Public Property mInfo As String Implements IFunctionResult(Of TResult, TStatus, TValue).mInfo

    Public Property mTime As DateTime = DateTime.Now Implements IFunctionResult(Of TResult, TStatus, TValue).mTime

    Public Property mException As Exception Implements IFunctionResult(Of TResult, TStatus, TValue).mException

    Public Property mMsgShowed As Boolean Implements IFunctionResult(Of TResult, TStatus, TValue).mMsgShowed

    Public Property mCallBack As ParameterizedThreadStart Implements IFunctionResult(Of TResult, TStatus, TValue).mCallBack

    ''' <summary>
    ''' Distinguishes between several fail results of one kind.
    ''' </summary>
    Public mErrCode As String

    Public mCustomData As Object

    ''' <summary>
    ''' Nothing until the first addExtend call.
    ''' </summary>
    Public _Dictionary As Dictionary(Of String, Object)

    ''' <summary>
    ''' The results of the sub steps, merged by the collectSubItemList* methods.
    ''' </summary>
    Public mSubItems As New List(Of FunctionResultBase(Of TResult, TStatus, TValue))

    ''' <summary>
    ''' The info lines gathered from the sub items.
    ''' </summary>
    Public mSubListInfo As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal pResult As TResult)
        mResult = pResult
    End Sub

    Public Sub New(ByVal pResult As TResult, ByVal pValue As TValue)
        mResult = pResult
        mValue = pValue
    End Sub

    Public Sub New(ByVal pResult As TResult, ByVal pInfo As String)
        mResult = pResult
        mInfo = pInfo
    End Sub

    Private Function getISelf() As IFunctionResult(Of TResult, TStatus, TValue) Implements IFunctionResult(Of TResult, TStatus, TValue).getSelf
        Return Me
    End Function

    Public Sub setStatus(ByVal pStatus As TStatus)
        mStatus = pStatus
    End Sub

    ''' <summary>
    ''' A key that is already present throws ArgumentException.
    ''' </summary>
    Public Sub addExtend(ByVal pKey As String, ByVal pValue As Object) Implements IFunctionResult(Of TResult, TStatus, TValue).addExtend
        If _Dictionary Is Nothing Then
            _Dictionary = New Dictionary(Of String, Object)
        End If
        _Dictionary.Add(pKey, pValue)
    End Sub

    Public Function getExtend(ByVal pKey As String, Optional ByVal pDefault As Object = Nothing) As Object Implements IFunctionResult(Of TResult, TStatus, TValue).getExtend
        If _Dictionary IsNot Nothing AndAlso _Dictionary.ContainsKey(pKey) Then
            Return _Dictionary(pKey)
        End If
        Return pDefault
    End Function

    Public Function getExceptionInfo() As String Implements IFunctionResult(Of TResult, TStatus, TValue).getExceptionInfo
        If mException IsNot Nothing Then
            Return mException.Message
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Info and exception message joined with a colon, or the info alone without an exception.
    ''' </summary>
    Public Overridable Function getInfoWithException() As String Implements IFunctionResult(Of TResult, TStatus, TValue).getInfoWithException
        Dim lExceptionInfo As String = getExceptionInfo()
        If String.IsNullOrEmpty(lExceptionInfo) Then
            Return mInfo
        End If
        Return mInfo & ":" & lExceptionInfo
    End Function

    Public Sub setCustomData(Of TCustom)(ByVal pCustomData As TCustom) Implements IFunctionResult(Of TResult, TStatus, TValue).setCustomData
        mCustomData = pCustomData
    End Sub

    Public Function getCustomData(Of TCustom)() As TCustom Implements IFunctionResult(Of TResult, TStatus, TValue).getCustomData
        Return CType(mCustomData, TCustom)
    End Function
End Class
