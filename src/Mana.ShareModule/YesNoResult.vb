' Models an operation outcome with three states (Yes, No, Unknown), plus info text, an error code,
' an optional exception and, in the generic class, a value. The non-generic YesNoResult is
' YesNoResult(Of Integer) with its own factory and conversion members. Each class keeps shared
' Yes, No and Unknown instances that are handed out and rebuilt when a caller has changed them.
' Factory methods build new instances and combine a caller's text with an exception message.
' Converters map the state onto SuccessFailResult or HandleResult. doFuncListSimple runs handlers
' in order and stops at the first result that is not Yes.
Imports Mana.Contracts.Share
Imports Newtonsoft.Json

''' <summary>
''' 具有设置是或否或者未知的结果
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class YesNoResult
    Inherits YesNoResult(Of Integer)
    Implements IYesNoResult

    Public Sub New()
    End Sub

    Public Sub New(ByVal pResult As EMYesNo)
        MyBase.New(pResult)
    End Sub

    Public Sub New(ByVal pResult As EMYesNo, ByVal pInfo As String)
        MyBase.New(pResult, pInfo)
    End Sub

    Overloads Function getSelf() As YesNoResult
        Return Me
    End Function

#Region " 构件YesNoResult方法"
    ''' <summary>
    ''' These shared instances are only read through the mYes, mNo and mUnknown getters, which
    ''' replace an instance if its info or result has been changed.
    ''' </summary>
    Private Shared _YesResult As New YesNoResult(EMYesNo.Yes)
    Private Shared _NoResult As New YesNoResult(EMYesNo.No)
    Private Shared _UnknownResult As New YesNoResult(EMYesNo.Unknown)

    ''' <summary>
    ''' Forwards to mYes, so both names return the same cached object.
    ''' </summary>
    Public Shared ReadOnly Property mYesResult As YesNoResult
        Get
            Return mYes
        End Get
    End Property

    Public Shared ReadOnly Property mYes As YesNoResult
        Get
            ' The cached instance is returned only while its info is empty and its result is still
            ' Yes. Otherwise a new Yes replaces it, so text a caller wrote into the shared object
            ' does not reach later callers.
            If String.IsNullOrEmpty(_YesResult.mInfo) AndAlso _YesResult.mResult = EMYesNo.Yes Then Return _YesResult
            _YesResult = New YesNoResult(EMYesNo.Yes)
            Return _YesResult
        End Get
    End Property

    Public Shared ReadOnly Property mNoResult As YesNoResult
        Get
            Return mNo
        End Get
    End Property

    Public Shared ReadOnly Property mNo As YesNoResult
        Get
            ' Same check as mYes: an info text written into the shared No, or a changed result,
            ' causes a fresh No to be built.
            If String.IsNullOrEmpty(_NoResult.mInfo) AndAlso _NoResult.mResult = EMYesNo.No Then Return _NoResult
            _NoResult = New YesNoResult(EMYesNo.No)
            Return _NoResult
        End Get
    End Property

    Public Shared ReadOnly Property mUnknownResult As YesNoResult
        Get
            Return mUnknown
        End Get
    End Property

    Public Shared ReadOnly Property mUnknown As YesNoResult
        Get
            ' Same check as mYes, for the shared Unknown instance.
            If String.IsNullOrEmpty(_UnknownResult.mInfo) AndAlso _UnknownResult.mResult = EMYesNo.Unknown Then Return _UnknownResult
            _UnknownResult = New YesNoResult(EMYesNo.Unknown)
            Return _UnknownResult
        End Get
    End Property

    Public Shared Function createYes(ByVal pInfo As String) As YesNoResult
        Return New YesNoResult(EMYesNo.Yes, pInfo)
    End Function

    Public Shared Function createNo(ByVal pInfo As String) As YesNoResult
        Return New YesNoResult(EMYesNo.No, pInfo)
    End Function

    Public Shared Function createNo(ByVal pInfo As String, ByVal pErrCode As String) As YesNoResult
        Return New YesNoResult(EMYesNo.No, pInfo) With {.mErrCode = pErrCode}
    End Function

    Public Shared Function createNo(ByVal pException As Exception) As YesNoResult
        ' A null exception gives the shared No, which has no info or error code.
        If pException Is Nothing Then Return mNo
        Return New YesNoResult(EMYesNo.No, pException.Message) With {.mException = pException}
    End Function

    Public Shared Function createNo(ByVal pException As Exception, ByVal pErrCode As String) As YesNoResult
        ' With no exception the result is still No and keeps pErrCode, but its info is an empty
        ' string.
        If pException Is Nothing Then Return createNo("", pErrCode)
        Return New YesNoResult(EMYesNo.No, pException.Message) With {.mException = pException, .mErrCode = pErrCode}
    End Function

    Public Shared Function createExceptionNo(ByVal pInfo As String, ByVal pException As Exception) As YesNoResult
        If pException Is Nothing Then Return createNo(pInfo)
        ' The info is the caller's text and the exception message joined by a colon. For example,
        ' "Save" and "Disk full" give "Save:Disk full". The exception object is kept in
        ' mException.
        Return New YesNoResult(EMYesNo.No, $"{pInfo}:{pException.Message}") With {.mException = pException}
    End Function

    Public Shared Function createNo(ByVal pInfo As String, ByVal pException As Exception, ByVal pErrCode As String) As YesNoResult
        ' Without an exception this falls back to the info-plus-error-code overload, so no colon
        ' is added.
        If pException Is Nothing Then Return createNo(pInfo, pErrCode)
        Return New YesNoResult(EMYesNo.No, $"{pInfo}:{pException.Message}") With {.mException = pException, .mErrCode = pErrCode}
    End Function

    Public Shared Function createUnknown(ByVal pInfo As String) As YesNoResult
        Return New YesNoResult(EMYesNo.Unknown, pInfo)
    End Function

    Public Shared Function createUnknown(ByVal pInfo As String, ByVal pException As Exception) As YesNoResult
        ' Same joining as createExceptionNo, but the state is Unknown instead of No.
        If pException Is Nothing Then Return createUnknown(pInfo)
        Return New YesNoResult(EMYesNo.Unknown, $"{pInfo}:{pException.Message}") With {.mException = pException}
    End Function

    Public Shared Function createUnknown(ByVal pInfo As String, ByVal pErrCode As String) As YesNoResult
        Return New YesNoResult(EMYesNo.Unknown, pInfo) With {.mErrCode = pErrCode}
    End Function

    ''' <summary>
    ''' Yes maps to Success and No maps to Fail; any other state becomes Unknown. Only info and the
    ''' error code are copied across.
    ''' </summary>
    Public Function toSuccessFailResult() As SuccessFailResult
        toSuccessFailResult = New SuccessFailResult
        Select Case mResult
            Case EMYesNo.Yes
                toSuccessFailResult.mResult = EMSuccessFail.Success
            Case EMYesNo.No
                toSuccessFailResult.mResult = EMSuccessFail.Fail
            Case Else
                toSuccessFailResult.mResult = EMSuccessFail.Unknown
        End Select
        toSuccessFailResult.mInfo = mInfo
        toSuccessFailResult.mErrCode = mErrCode
    End Function

    ''' <summary>
    ''' Unknown, or any state other than Yes or No, maps to handleCancel, not to a failure.
    ''' </summary>
    Public Function toHandleResult() As HandleResult
        toHandleResult = New HandleResult
        Select Case mResult
            Case EMYesNo.Yes
                toHandleResult.mResult = EMHandleResult.handleOK
            Case EMYesNo.No
                toHandleResult.mResult = EMHandleResult.handleFail
            Case Else
                toHandleResult.mResult = EMHandleResult.handleCancel
        End Select
        toHandleResult.mInfo = mInfo
        toHandleResult.mErrCode = mErrCode
    End Function

    ''' <summary>
    ''' Same mapping as the non-generic toHandleResult. The returned object's value is left unset
    ''' because nothing is copied into it.
    ''' </summary>
    Public Function toHandleResult(Of TValue)() As HandleResult(Of TValue)
        toHandleResult = New HandleResult(Of TValue)
        Select Case mResult
            Case EMYesNo.Yes
                toHandleResult.mResult = EMHandleResult.handleOK
            Case EMYesNo.No
                toHandleResult.mResult = EMHandleResult.handleFail
            Case Else
                toHandleResult.mResult = EMHandleResult.handleCancel
        End Select
        toHandleResult.mInfo = mInfo
        toHandleResult.mErrCode = mErrCode
    End Function

    ''' <summary>
    ''' 多个函数，直接直接调用，最后返回的返回值中包含所有函数列表的调用情况，多个函数简单组合，除了第一个第一个参数使用Unknown，后续的都使用Yes
    ''' </summary>
    Public Overloads Shared Function doFuncListSimple(ParamArray pNextHandler() As Func(Of YesNoResult)) As YesNoResult
        ' Debug.Assert runs only in debug builds, so the inner method must still cope with a null
        ' or empty array.
        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count > 0, "执行doFuncListSimple的参数不能为空")
        ' Reuses the generic loop. If it returns its own cached Unknown, which is a YesNoResult(Of
        ' Integer) and not a YesNoResult, TryCast yields Nothing and the non-generic Unknown is
        ' returned instead. This happens, for example, when every handler is Nothing.
        Return If(TryCast(YesNoResult(Of Integer).doFuncListSimple(pNextHandler), YesNoResult), mUnknownResult)
    End Function

    ''' <summary>
    ''' 多个函数，直接直接调用，最后返回的返回值中包含所有函数列表的调用情况，多个函数简单组合，除了第一个第一个参数使用Unknown，后续的都使用Yes
    ''' </summary>
    Public Overloads Shared Function doFuncListSimple(ParamArray pNextHandler() As Func(Of YesNoResult, YesNoResult)) As YesNoResult
        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count > 0, "执行doFuncListSimple的参数不能为空")
        ' The chain starts from Unknown, so the first handler receives Unknown and each later
        ' handler receives its predecessor's result.
        Dim lYesNoResult As YesNoResult = mUnknownResult
        ' Repeats the asserted checks because the asserts are removed in release builds; a null or
        ' empty array returns Unknown.
        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            For i As Integer = 0 To pNextHandler.Length - 1
                Dim hHandler As Func(Of YesNoResult, YesNoResult) = pNextHandler(i)
                If hHandler IsNot Nothing Then
                    lYesNoResult = hHandler(lYesNoResult)
                    ' Stops at the first result that is not Yes. For example, with handlers A
                    ' returning Yes, B returning No and C, B's No is returned and C is never
                    ' called.
                    If lYesNoResult.mResult <> EMYesNo.Yes Then Return lYesNoResult
                End If
            Next
        End If
        ' If at least one handler ran, this is the last handler's Yes. If every entry was Nothing,
        ' it is the starting Unknown.
        Return lYesNoResult
    End Function

    ''' <summary>
    ''' 从结果集中找到一个为No的转态返回，如果所有返回值都是Yes，那么返回Yes否则返回第一个No，不管结果集中是否有Unknown
    ''' </summary>
    Public Shared Function filtrateNoResult(ParamArray pResultArray() As YesNoResult) As YesNoResult
        Debug.Assert(pResultArray IsNot Nothing, "判断列表不能为空")
        ' A null or empty array counts as all Yes and returns the shared Yes.
        If pResultArray Is Nothing OrElse pResultArray.Length <= 0 Then Return mYesResult
        For Each lResult As YesNoResult In pResultArray
            ' The first No is returned as is and the remaining entries are not examined. Unknown
            ' entries never stop the scan, so Yes, Unknown, Yes gives Yes.
            If lResult.mResult = EMYesNo.No Then Return lResult
        Next
        Return mYesResult
    End Function

#End Region
End Class

''' <summary>
''' 具有设置是或否或者未知的结果
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class YesNoResult(Of TValue)
    Inherits InfoResultBase(Of EMYesNo, EMNextStep, TValue)
    Implements IYesNoResult(Of TValue)

    ''' <summary>
    ''' Leaves the result at whatever default the base class sets.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal pResult As EMYesNo)
        MyBase.New(pResult)
    End Sub

    Public Sub New(ByVal pResult As EMYesNo, ByVal pValue As TValue)
        MyBase.New(pResult, pValue)
    End Sub

    Public Sub New(ByVal pResult As EMYesNo, ByVal pInfo As String)
        MyBase.New(pResult, pInfo)
    End Sub

    Overloads Function getSelf() As YesNoResult(Of TValue)
        Return Me
    End Function

#Region " 构件YesNoResult方法"
    ''' <summary>
    ''' Shared fields of a generic class exist once per type argument, so YesNoResult(Of String) and
    ''' YesNoResult(Of Integer) each have their own cached instances.
    ''' </summary>
    Private Shared _YesResult As New YesNoResult(Of TValue)(EMYesNo.Yes)
    Private Shared _NoResult As New YesNoResult(Of TValue)(EMYesNo.No)
    Private Shared _UnknownResult As New YesNoResult(Of TValue)(EMYesNo.Unknown)

    Public Shared ReadOnly Property mYesResult As YesNoResult(Of TValue)
        Get
            Return mYes
        End Get
    End Property

    Public Shared ReadOnly Property mYes As YesNoResult(Of TValue)
        Get
            ' Same reuse rule as the non-generic mYes: the instance is rebuilt if its info was
            ' filled or its result changed.
            If String.IsNullOrEmpty(_YesResult.mInfo) AndAlso _YesResult.mResult = EMYesNo.Yes Then Return _YesResult
            _YesResult = New YesNoResult(Of TValue)(EMYesNo.Yes)
            Return _YesResult
        End Get
    End Property

    Public Shared ReadOnly Property mNoResult As YesNoResult(Of TValue)
        Get
            Return mNo
        End Get
    End Property

    Public Shared ReadOnly Property mNo As YesNoResult(Of TValue)
        Get
            If String.IsNullOrEmpty(_NoResult.mInfo) AndAlso _NoResult.mResult = EMYesNo.No Then Return _NoResult
            _NoResult = New YesNoResult(Of TValue)(EMYesNo.No)
            Return _NoResult
        End Get
    End Property

    Public Shared ReadOnly Property mUnknownResult As YesNoResult(Of TValue)
        Get
            Return mUnknown
        End Get
    End Property

    Public Shared ReadOnly Property mUnknown As YesNoResult(Of TValue)
        Get
            If String.IsNullOrEmpty(_UnknownResult.mInfo) AndAlso _UnknownResult.mResult = EMYesNo.Unknown Then Return _UnknownResult
            _UnknownResult = New YesNoResult(Of TValue)(EMYesNo.Unknown)
            Return _UnknownResult
        End Get
    End Property

    Public Shared Function createNo(ByVal pInfo As String) As YesNoResult(Of TValue)
        Return New YesNoResult(Of TValue)(EMYesNo.No, pInfo)
    End Function

    Public Shared Function createNo(ByVal pValue As TValue) As YesNoResult(Of TValue)
        Return New YesNoResult(Of TValue)(EMYesNo.No, pValue)
    End Function

    Public Shared Function createNo(ByVal pInfo As String, ByVal pValue As TValue) As YesNoResult(Of TValue)
        ' getSelf returns the same instance, so the value set in the With block is kept on the
        ' returned object.
        Return New YesNoResult(Of TValue)(EMYesNo.No, pInfo) With {.mValue = pValue}.getSelf
    End Function

    Public Shared Function createExceptionNo(ByVal pInfo As String, ByVal pException As Exception) As YesNoResult(Of TValue)
        ' A null exception gives a plain No that carries pInfo as its info.
        If pException Is Nothing Then Return createNo(pInfo)
        Return New YesNoResult(Of TValue)(EMYesNo.No, $"{pInfo}:{pException.Message}") With {.mException = pException}
    End Function

    Public Shared Function createYes(ByVal pValue As TValue) As YesNoResult(Of TValue)
        Return New YesNoResult(Of TValue)(EMYesNo.Yes, pValue)
    End Function

    Public Shared Function createYes(ByVal pInfo As String, ByVal pValue As TValue) As YesNoResult(Of TValue)
        Return New YesNoResult(Of TValue)(EMYesNo.Yes, pInfo) With {.mValue = pValue}.getSelf
    End Function

    Public Shared Function createUnknown(ByVal pInfo As String) As YesNoResult(Of TValue)
        Return New YesNoResult(Of TValue)(EMYesNo.Unknown, pInfo)
    End Function

    ''' <summary>
    ''' Only the state, info and error code are copied; the value and the exception are dropped.
    ''' </summary>
    Public Function toYesNoResult() As YesNoResult
        Return New YesNoResult(mResult, mInfo) With {.mErrCode = mErrCode}
    End Function

    ''' <summary>
    ''' Copies the state mapping, info, value and error code. The exception is not copied.
    ''' </summary>
    Public Function toSuccessFailResult() As SuccessFailResult(Of TValue)
        toSuccessFailResult = New SuccessFailResult(Of TValue)
        Select Case mResult
            Case EMYesNo.Yes
                toSuccessFailResult.mResult = EMSuccessFail.Success
            Case EMYesNo.No
                toSuccessFailResult.mResult = EMSuccessFail.Fail
            Case Else
                toSuccessFailResult.mResult = EMSuccessFail.Unknown
        End Select
        toSuccessFailResult.mInfo = mInfo
        toSuccessFailResult.mValue = mValue
        toSuccessFailResult.mErrCode = mErrCode
    End Function

    ''' <summary>
    ''' 多个函数，直接直接调用，最后返回的返回值中包含所有函数列表的调用情况，多个函数简单组合，除了第一个第一个参数使用Unknown，后续的都使用Yes
    ''' </summary>
    Public Overloads Shared Function doFuncListSimple(ParamArray pNextHandler() As Func(Of YesNoResult(Of TValue))) As YesNoResult(Of TValue)
        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count > 0, "执行doFuncListSimple的参数不能为空")
        ' Unlike the non-generic overload, these handlers take no input, so each one runs
        ' independently. The loop still stops at the first result that is not Yes.
        Dim lYesNoResult As YesNoResult(Of TValue) = mUnknownResult
        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            For i As Integer = 0 To pNextHandler.Length - 1
                Dim hHandler As Func(Of YesNoResult(Of TValue)) = pNextHandler(i)
                If hHandler IsNot Nothing Then
                    lYesNoResult = hHandler()
                    If lYesNoResult.mResult <> EMYesNo.Yes Then Return lYesNoResult
                End If
            Next
        End If
        Return lYesNoResult
    End Function
#End Region
End Class
