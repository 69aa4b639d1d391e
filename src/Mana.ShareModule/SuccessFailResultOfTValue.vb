' Wraps a tri-state outcome (success, fail or doNothing) and an optional typed value, on top of
' InfoResultBase with EMSuccessFail as the result and EMNextStep as the status. Shared factory
' methods and cached instances create results. Shared pipeline helpers run handler delegates in
' order and stop on certain outcomes. The filtrate helpers pick one result from a set, and the
' collect methods fold this instance's mSubItems into its own result and info. The to* methods
' copy the outcome, info, status, exception and error code into the other result types of the same
' module.
Imports Mana.Contracts.Share
Imports Newtonsoft.Json

''' <summary>
''' With MemberSerialization.OptIn, Json.NET writes only members that are explicitly marked; no
''' member declared in this class carries such a mark, so the serialized shape comes from the base
''' type's members.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class SuccessFailResult(Of TValue)
    Inherits InfoResultBase(Of EMSuccessFail, EMNextStep, TValue)
    Implements ISuccessFailResult(Of TValue)

    Public Sub New()
    End Sub

    Public Sub New(ByVal pResult As EMSuccessFail)
        MyBase.New(pResult)
    End Sub

    Public Sub New(ByVal pResult As EMSuccessFail, ByVal pInfo As String)
        MyBase.New(pResult, pInfo)
    End Sub

    Public Sub New(ByVal pResult As EMSuccessFail, ByVal pValue As TValue)
        MyBase.New(pResult, pValue)
    End Sub

    ''' <summary>
    ''' The base constructor receives only result and info, so the value is stored afterwards;
    ''' createDoNothing(pValue, pInfo) relies on this overload.
    ''' </summary>
    Public Sub New(ByVal pResult As EMSuccessFail, ByVal pInfo As String, ByVal pValue As TValue)
        MyBase.New(pResult, pInfo)
        mValue = pValue
    End Sub

    ''' <summary>
    ''' The base only takes the result here; status and value are set on the fields directly, so
    ''' mInfo stays whatever the base constructor leaves it.
    ''' </summary>
    Public Sub New(ByVal pResult As EMSuccessFail, ByVal pStatus As EMNextStep, ByVal pValue As TValue)
        MyBase.New(pResult)
        mStatus = pStatus
        mValue = pValue
    End Sub

    Public Function getSelf() As SuccessFailResult(Of TValue)
        Return Me
    End Function

    ''' <summary>
    ''' setSuccess, setFail and setNothing, like the setStatus* methods below, overwrite mInfo only
    ''' for a non-empty argument. For example, setFail("") on a result whose info is "x" switches
    ''' the result to fail but keeps "x".
    ''' </summary>
    Public Sub setSuccess(Optional pInfo As String = Nothing)
        mResult = EMSuccessFail.success
        If Not String.IsNullOrEmpty(pInfo) Then
            mInfo = pInfo
        End If
    End Sub

    Public Sub setFail(Optional pInfo As String = Nothing)
        mResult = EMSuccessFail.fail
        If Not String.IsNullOrEmpty(pInfo) Then
            mInfo = pInfo
        End If
    End Sub

    Public Sub setNothing(Optional pInfo As String = Nothing)
        mResult = EMSuccessFail.doNothing
        If Not String.IsNullOrEmpty(pInfo) Then
            mInfo = pInfo
        End If
    End Sub
    '设置为继续状态
    Public Sub setStatusContinue(Optional pInfo As String = Nothing)
        setStatus(EMNextStep.continueNext)
        If Not String.IsNullOrEmpty(pInfo) Then
            mInfo = pInfo
        End If
    End Sub
    '设置为结束状态
    Public Sub setStatusEnd(Optional pInfo As String = Nothing)
        setStatus(EMNextStep.endAll)
        If Not String.IsNullOrEmpty(pInfo) Then
            mInfo = pInfo
        End If
    End Sub

    Public Sub setStatusRetry(Optional pInfo As String = Nothing)
        Me.setStatus(EMNextStep.retryAgain)
        If Not String.IsNullOrEmpty(pInfo) Then
            mInfo = pInfo
        End If
    End Sub

    ''' <summary>
    ''' doNothing is neither fail nor success, so for such a result isFail and isSuccess both report
    ''' False.
    ''' </summary>
    Public Function isFail() As Boolean
        Return mResult = EMSuccessFail.fail
    End Function

    Public ReadOnly Property isSuccess As Boolean
        Get
            Return mResult = EMSuccessFail.success
        End Get
    End Property

    ''' <summary>
    ''' Calls each handler in order and returns the first result that is not success, so later
    ''' handlers are skipped. If all handlers succeed, the last handler's result is returned. For
    ''' example, handlers returning success, doNothing, fail give the doNothing result, and the
    ''' third handler never runs.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenSuccess(
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count > 0, "执行doFuncListSimple的参数不能为空")

        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            ' The seed is the shared doNothing instance, so a list made only of Nothing entries
            ' returns it unchanged.
            Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).mDoNothingResult
            For vIx = 0 To pNextHandler.Length - 1
                Dim vHandler As Func(Of SuccessFailResult(Of TValue)) = pNextHandler(vIx)
                ' Nothing entries are skipped rather than called; they neither stop the chain nor
                ' change vResult.
                If vHandler Is Nothing Then Continue For
                vResult = vHandler()
                If vResult.mResult <> EMSuccessFail.success Then
                    Return vResult
                End If
            Next
            Return vResult
        Else
            Return SuccessFailResult(Of TValue).mDoNothingResult
        End If
    End Function

    ''' <summary>
    ''' Same stopping rule as the overload above, but each handler receives the result of the
    ''' previous one. The first handler is handed the shared doNothing instance, so it should not
    ''' modify that argument.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenSuccess(
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count > 0, "执行doFuncListSimple的参数不能为空")

        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).mDoNothingResult
            For vIx = 0 To pNextHandler.Length - 1
                Dim vHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue)) = pNextHandler(vIx)
                If vHandler Is Nothing Then Continue For
                vResult = vHandler(vResult)
                If vResult.mResult <> EMSuccessFail.success Then
                    Return vResult
                End If
            Next
            Return vResult
        Else
            Return SuccessFailResult(Of TValue).mDoNothingResult
        End If
    End Function

    ''' <summary>
    ''' Stops only on fail; success and doNothing both let the next handler run. The returned result
    ''' is the first fail or, when none occurs, the last handler's result. For example, success,
    ''' doNothing, success return the final success.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenNotFailed(
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count > 0, "执行doFuncListSimple的参数不能为空")

        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).mDoNothingResult
            For vIx = 0 To pNextHandler.Length - 1
                Dim vHandler As Func(Of SuccessFailResult(Of TValue)) = pNextHandler(vIx)
                If vHandler Is Nothing Then Continue For
                vResult = vHandler()
                If vResult.mResult = EMSuccessFail.fail Then
                    Return vResult
                End If
            Next
            Return vResult
        Else
            Return SuccessFailResult(Of TValue).mDoNothingResult
        End If
    End Function

    ''' <summary>
    ''' Each handler receives the previous handler's result, starting from the shared doNothing
    ''' instance, and the chain ends at the first fail.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenNotFailed(
            ByVal ParamArray pHandlerList As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        Debug.Assert(pHandlerList IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pHandlerList.Count > 0, "执行doFuncListSimple的参数不能为空")

        If pHandlerList IsNot Nothing AndAlso pHandlerList.Length > 0 Then
            Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).mDoNothingResult
            For vIx = 0 To pHandlerList.Length - 1
                Dim vHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue)) = pHandlerList(vIx)
                If vHandler Is Nothing Then Continue For
                vResult = vHandler(vResult)
                If vResult.mResult = EMSuccessFail.fail Then
                    Return vResult
                End If
            Next
            Return vResult
        Else
            Return SuccessFailResult(Of TValue).mDoNothingResult
        End If
    End Function

    '如果前面的结果是失败，那么直接返回
    '如果前面的结果是成功，那么到nextHandler所代表的子过程中执行,直到失败或者执行到最后
    '这个顺序就不能反过来，前面的条件是要重要许多的
    Public Shared Function doFuncListBasic(
            pPrevResult As SuccessFailResult(Of TValue),
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        ' A missing previous result yields the shared doNothing instance, and no handler is
        ' called.
        If pPrevResult Is Nothing Then
            Return SuccessFailResult(Of TValue).mDoNothingResult
        End If
        ' Handlers run only after a successful previous result. A fail or doNothing previous
        ' result is returned as it is, which keeps an earlier failure from being overwritten by
        ' later steps.
        If pPrevResult.mResult = EMSuccessFail.success AndAlso pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim vResult As SuccessFailResult(Of TValue) = pPrevResult
            For vIx = 0 To pNextHandler.Length - 1
                Dim vHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue)) = pNextHandler(vIx)
                If vHandler Is Nothing Then Continue For
                vResult = vHandler(vResult)
                ' Once the chain has started, only fail stops it; a doNothing from a handler is
                ' passed on to the next one. For example, with a successful previous result,
                ' handlers returning doNothing then success yield that success.
                If vResult.mResult = EMSuccessFail.fail Then
                    Return vResult
                End If
            Next
            Return vResult
        Else
            Return pPrevResult
        End If
    End Function
    '这里添加了一个失败处理器
    Public Shared Function doFuncListWithFailHandler(
            pPrevResult As SuccessFailResult(Of TValue),
            pFailHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue)),
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        ' The fail handler is called whenever the chained outcome is not success, which includes
        ' doNothing and the case where pPrevResult was Nothing. The value it returns is not used;
        ' the chained result is what the caller gets back.
        Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).doFuncListBasic(pPrevResult, pNextHandler)
        If vResult.mResult <> EMSuccessFail.success AndAlso pFailHandler IsNot Nothing Then
            pFailHandler(vResult)
        End If
        Return vResult
    End Function

    '这里添加了一个失败处理器
    Public Shared Function doFuncListWithFailHandler(
            pPrevResult As SuccessFailResult(Of TValue),
            pFailHandler As Action(Of SuccessFailResult(Of TValue)),
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        ' Same flow as the overload above, with the fail handler run only for its side effects.
        Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).doFuncListBasic(pPrevResult, pNextHandler)
        If vResult.mResult <> EMSuccessFail.success AndAlso pFailHandler IsNot Nothing Then
            pFailHandler(vResult)
        End If
        Return vResult
    End Function

    ''' <summary>
    ''' Same gate and stopping rule as the other doFuncListBasic, except that handlers take no
    ''' argument and never see pPrevResult or each other's results.
    ''' </summary>
    Public Shared Function doFuncListBasic(
            pPrevResult As SuccessFailResult(Of TValue),
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        If pPrevResult Is Nothing Then
            Return SuccessFailResult(Of TValue).mDoNothingResult
        End If
        If pPrevResult.mResult = EMSuccessFail.success AndAlso pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim vResult As SuccessFailResult(Of TValue) = pPrevResult
            For vIx = 0 To pNextHandler.Length - 1
                Dim vHandler As Func(Of SuccessFailResult(Of TValue)) = pNextHandler(vIx)
                If vHandler Is Nothing Then Continue For
                ' Each handler's return value replaces vResult, so the previous result only
                ' matters for the success gate above.
                vResult = vHandler()
                If vResult.mResult = EMSuccessFail.fail Then
                    Return vResult
                End If
            Next
            Return vResult
        Else
            Return pPrevResult
        End If
    End Function

    ''' <summary>
    ''' The chain runs through the parameterless-handler doFuncListBasic; a non-success outcome
    ''' triggers the fail handler and the chained result is returned.
    ''' </summary>
    Public Shared Function doFuncListWithFailHandler(
            pPrevResult As SuccessFailResult(Of TValue),
            pFailHandler As Func(Of SuccessFailResult(Of TValue), SuccessFailResult(Of TValue)),
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).doFuncListBasic(pPrevResult, pNextHandler)
        If vResult.mResult <> EMSuccessFail.success AndAlso pFailHandler IsNot Nothing Then
            pFailHandler(vResult)
        End If
        Return vResult
    End Function

    ''' <summary>
    ''' Differs from the overload above only in taking an Action fail handler.
    ''' </summary>
    Public Shared Function doFuncListWithFailHandler(
            pPrevResult As SuccessFailResult(Of TValue),
            pFailHandler As Action(Of SuccessFailResult(Of TValue)),
            ByVal ParamArray pNextHandler As Func(Of SuccessFailResult(Of TValue))()) _
            As SuccessFailResult(Of TValue)

        Dim vResult As SuccessFailResult(Of TValue) = SuccessFailResult(Of TValue).doFuncListBasic(pPrevResult, pNextHandler)
        If vResult.mResult <> EMSuccessFail.success AndAlso pFailHandler IsNot Nothing Then
            pFailHandler(vResult)
        End If
        Return vResult
    End Function

#Region "@工作流程控制"
    ''' <summary>
    ''' pPrevResult must not be Nothing, because its mResult is read first. Success returns the
    ''' success handler's result, fail returns the fail handler's result, and every other case
    ''' returns pPrevResult itself.
    ''' </summary>
    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenFunc(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
                 ByVal pSuccessHandler As Func(Of SuccessFailResult(Of TValue)),
                 ByVal pFailHandler As Func(Of SuccessFailResult(Of TValue))) As SuccessFailResult(Of TValue)
        If pPrevResult.mResult = EMSuccessFail.success Then
            If pSuccessHandler IsNot Nothing Then
                Return pSuccessHandler()
            End If
        Else
            ' A doNothing previous result reaches neither handler and falls through to return
            ' pPrevResult.
            If pPrevResult.mResult = EMSuccessFail.fail AndAlso pFailHandler IsNot Nothing Then
                Return pFailHandler()
            End If
        End If
        Return pPrevResult
    End Function

    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenSuccessFunc(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
            ByVal pSuccessHandler As Func(Of SuccessFailResult(Of TValue))) As SuccessFailResult(Of TValue)

        ' Passing Nothing as the fail handler makes a failed pPrevResult come back unchanged.
        Return FuncThenFunc(pPrevResult, pSuccessHandler, Nothing)
    End Function

    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenFuncWithMsgBox(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
                 ByVal pSuccessHandler As Func(Of SuccessFailResult(Of TValue)),
                 ByVal pFailHandler As Func(Of SuccessFailResult(Of TValue))) As SuccessFailResult(Of TValue)
        ' Unlike FuncThenFunc, a fail with no fail handler shows mInfo in a modal message box
        ' before pPrevResult is returned.
        If pPrevResult.mResult = EMSuccessFail.success Then
            If pSuccessHandler IsNot Nothing Then
                Return pSuccessHandler()
            End If
        ElseIf pPrevResult.mResult = EMSuccessFail.fail Then
            If pFailHandler IsNot Nothing Then
                Return pFailHandler()
            Else
                ' mMsgShowed is set after the box is shown, so passing the same failed result
                ' through again does not repeat the message.
                If Not pPrevResult.mMsgShowed Then
                    MsgBox(pPrevResult.mInfo, MsgBoxStyle.OkOnly, "")
                    pPrevResult.mMsgShowed = True
                End If
            End If
        End If
        Return pPrevResult
    End Function

    ''' <summary>
    ''' Delegates to the two-handler overload with no fail handler. Handlers here are side effects
    ''' only, and the same pPrevResult instance is always returned.
    ''' </summary>
    Public Shared Function FuncThenAct(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
            ByVal pSuccessHandler As Action) _
            As SuccessFailResult(Of TValue)

        Return FuncThenAct(pPrevResult, pSuccessHandler, Nothing)
    End Function

    ''' <summary>
    ''' Same as above, with the success handler receiving pPrevResult.
    ''' </summary>
    Public Shared Function FuncThenAct(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
            ByVal pSuccessHandler As Action(Of SuccessFailResult(Of TValue))) _
            As SuccessFailResult(Of TValue)

        Return FuncThenAct(pPrevResult, pSuccessHandler, Nothing)
    End Function

    Public Shared Function FuncThenAct(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
            ByVal pSuccessHandler As Action,
            ByVal pFailHandler As Action) _
            As SuccessFailResult(Of TValue)

        ' Only success or fail trigger a handler; doNothing triggers neither, and the result
        ' passes through untouched in every case.
        If pPrevResult.mResult = EMSuccessFail.success Then
            If pSuccessHandler IsNot Nothing Then
                pSuccessHandler()
            End If
        ElseIf pPrevResult.mResult = EMSuccessFail.fail Then
            If pFailHandler IsNot Nothing Then
                pFailHandler()
            End If
        End If
        Return pPrevResult
    End Function

    Public Shared Function FuncThenAct(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
            ByVal pSuccessHandler As Action(Of SuccessFailResult(Of TValue)),
            ByVal pFailHandler As Action(Of SuccessFailResult(Of TValue))) _
            As SuccessFailResult(Of TValue)

        ' Both handlers receive pPrevResult itself, so any changes they make to it are visible in
        ' the returned object.
        If pPrevResult.mResult = EMSuccessFail.success Then
            If pSuccessHandler IsNot Nothing Then
                pSuccessHandler(pPrevResult)
            End If
        ElseIf pPrevResult.mResult = EMSuccessFail.fail Then
            If pFailHandler IsNot Nothing Then
                pFailHandler(pPrevResult)
            End If
        End If
        Return pPrevResult
    End Function

    ''' <summary>
    ''' pValue1 is handed to the success handler, which lets a caller pass an argument without
    ''' capturing it in a lambda. Fail calls the parameterless fail handler, and doNothing returns
    ''' pPrevResult.
    ''' </summary>
    Public Shared Function FuncThenFunc(Of T1)(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
                 ByVal pSuccessHandler As Func(Of T1, SuccessFailResult(Of TValue)),
                 ByVal pFailHandler As Func(Of SuccessFailResult(Of TValue)),
                 ByVal pValue1 As T1) As SuccessFailResult(Of TValue)
        If pPrevResult.mResult = EMSuccessFail.success Then
            If pSuccessHandler IsNot Nothing Then
                Return pSuccessHandler(pValue1)
            End If
        Else
            If pPrevResult.mResult = EMSuccessFail.fail AndAlso pFailHandler IsNot Nothing Then
                Return pFailHandler()
            End If
        End If
        Return pPrevResult
    End Function

    ''' <summary>
    ''' No fail handler is supplied, so a failed pPrevResult is returned as it is.
    ''' </summary>
    Public Shared Function FuncThenFunc(Of T1)(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
            ByVal pSuccessHandler As Func(Of T1, SuccessFailResult(Of TValue)),
            ByVal pValue1 As T1) As SuccessFailResult(Of TValue)

        Return FuncThenFunc(Of T1)(pPrevResult, pSuccessHandler, Nothing, pValue1)
    End Function

    ''' <summary>
    ''' Same branching as FuncThenFunc(Of T1), plus the one-time message box on a fail that has no
    ''' fail handler, guarded by mMsgShowed.
    ''' </summary>
    Public Shared Function FuncThenFuncWithValueAndMsgBox(Of T1)(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
                 ByVal pSuccessHandler As Func(Of T1, SuccessFailResult(Of TValue)),
                 ByVal pFailHandler As Func(Of SuccessFailResult(Of TValue)),
                 ByVal pValue1 As T1) As SuccessFailResult(Of TValue)
        If pPrevResult.mResult = EMSuccessFail.success Then
            If pSuccessHandler IsNot Nothing Then
                Return pSuccessHandler(pValue1)
            End If
        ElseIf pPrevResult.mResult = EMSuccessFail.fail Then
            If pFailHandler IsNot Nothing Then
                Return pFailHandler()
            Else
                If Not pPrevResult.mMsgShowed Then
                    MsgBox(pPrevResult.mInfo, MsgBoxStyle.OkOnly, "")
                    pPrevResult.mMsgShowed = True
                End If
            End If
        End If
        Return pPrevResult
    End Function

    ''' <summary>
    ''' Runs the success action with pValue1 or the fail action; doNothing runs neither, and
    ''' pPrevResult is returned in all cases.
    ''' </summary>
    Public Shared Function FuncThenActWithValue(Of T1)(
            ByVal pPrevResult As SuccessFailResult(Of TValue),
                 ByVal pSuccessHandler As Action(Of T1),
                 ByVal pFailHandler As Action,
                 ByVal pValue1 As T1) As SuccessFailResult(Of TValue)
        If pPrevResult.mResult = EMSuccessFail.success Then
            If pSuccessHandler IsNot Nothing Then
                pSuccessHandler(pValue1)
            End If
        Else
            If pPrevResult.mResult = EMSuccessFail.fail AndAlso pFailHandler IsNot Nothing Then
                pFailHandler()
            End If
        End If
        Return pPrevResult
    End Function

#End Region 'Result流程控制
    ''' <summary>
    ''' 过滤出成功的结果，如果所有结果都是失败，将返回第一个
    ''' </summary>
    ''' <param name="pResultArray"></param>
    ''' <returns></returns>
    Public Shared Function filtrateSuccessResult(pResultArray As IList(Of SuccessFailResult(Of TValue))) As SuccessFailResult(Of TValue)
        ' Both public overloads share filtrateSuccessResultInner, so a ParamArray call and a list
        ' behave identically.
        Return filtrateSuccessResultInner(pResultArray)
    End Function

    Public Shared Function filtrateSuccessResult(ParamArray pResultArray As SuccessFailResult(Of TValue)()) As SuccessFailResult(Of TValue)
        Return filtrateSuccessResultInner(pResultArray)
    End Function

    ''' <summary>
    ''' Any success anywhere in the list wins over an earlier fail. For example, [doNothing, fail A,
    ''' success B] returns B, and [doNothing, fail A, fail C] returns A.
    ''' </summary>
    Private Shared Function filtrateSuccessResultInner(pResultArray As IList(Of SuccessFailResult(Of TValue))) As SuccessFailResult(Of TValue)
        ' A Nothing or empty list returns the shared doNothing instance.
        If pResultArray Is Nothing OrElse pResultArray.Count <= 0 Then
            Return mDoNothing
        End If
        Dim vFirstFail As SuccessFailResult(Of TValue) = Nothing
        For Each vResult As SuccessFailResult(Of TValue) In pResultArray
            If vResult.mResult = EMSuccessFail.success Then Return vResult
            If vResult.mResult = EMSuccessFail.fail AndAlso vFirstFail Is Nothing Then
                vFirstFail = vResult
            End If
        Next
        If vFirstFail IsNot Nothing Then Return vFirstFail
        ' Only reached when every element is doNothing, so the first element is returned.
        Return pResultArray(0)
    End Function

    ''' <summary>
    ''' 过滤出失败的结果，没有失败的结果将返回第一个
    ''' </summary>
    ''' <param name="pResultArray"></param>
    ''' <returns></returns>
    Public Shared Function filtrateFailResult(pResultArray As IList(Of SuccessFailResult(Of TValue))) As SuccessFailResult(Of TValue)
        Return filtrateFailResultInner(pResultArray)
    End Function

    Public Shared Function filtrateFailResult(ParamArray pResultArray As SuccessFailResult(Of TValue)()) As SuccessFailResult(Of TValue)
        Return filtrateFailResultInner(pResultArray)
    End Function

    ''' <summary>
    ''' Mirror image of filtrateSuccessResultInner: any fail wins, otherwise the first success,
    ''' otherwise element 0. For example, [success A, doNothing, fail B] returns B.
    ''' </summary>
    Private Shared Function filtrateFailResultInner(pResultArray As IList(Of SuccessFailResult(Of TValue))) As SuccessFailResult(Of TValue)
        If pResultArray Is Nothing OrElse pResultArray.Count <= 0 Then
            Return mDoNothingResult
        End If
        Dim vFirstSuccess As SuccessFailResult(Of TValue) = Nothing
        For Each vResult As SuccessFailResult(Of TValue) In pResultArray
            If vResult.mResult = EMSuccessFail.fail Then Return vResult
            If vResult.mResult = EMSuccessFail.success AndAlso vFirstSuccess Is Nothing Then
                vFirstSuccess = vResult
            End If
        Next
        If vFirstSuccess IsNot Nothing Then Return vFirstSuccess
        Return pResultArray(0)
    End Function

    ''' <summary>
    ''' 过滤出结果不是无动作的，如果全部都是无动作的，将返回第一个
    ''' </summary>
    ''' <param name="pResultArray">结果数组</param>
    ''' <returns></returns>
    Public Shared Function filtrateFailOrSuccessResult(ParamArray pResultArray As SuccessFailResult(Of TValue)()) As SuccessFailResult(Of TValue)
        If pResultArray Is Nothing OrElse pResultArray.Length <= 0 Then
            Return mDoNothingResult
        End If
        For Each vResult As SuccessFailResult(Of TValue) In pResultArray
            If vResult.mResult = EMSuccessFail.fail Then Return vResult
            If vResult.mResult = EMSuccessFail.success Then Return vResult
        Next
        Return pResultArray(0)
    End Function

    ''' <summary>
    ''' 过滤出结果不是成功的, 如果全部都是成功，将返回第一个
    ''' </summary>
    ''' <param name="pResultArray">结果数组</param>
    ''' <returns></returns>
    Public Shared Function filtrateFailOrNothingResult(ParamArray pResultArray As SuccessFailResult(Of TValue)()) As SuccessFailResult(Of TValue)
        ' Returns the first element that is fail or doNothing, scanned in order without giving
        ' fail priority. For example, [success, doNothing X, fail Y] returns X. When all elements
        ' are success, element 0 is returned.
        If pResultArray Is Nothing OrElse pResultArray.Length <= 0 Then
            Return mDoNothing
        End If
        For Each vResult As SuccessFailResult(Of TValue) In pResultArray
            If vResult.mResult = EMSuccessFail.fail Then Return vResult
            If vResult.mResult = EMSuccessFail.doNothing Then Return vResult
        Next
        Return pResultArray(0)
    End Function

    Public Shared Shadows Narrowing Operator CType(ByVal v As SuccessFailResult) As SuccessFailResult(Of TValue)
        Return v.toSuccessFailResult(Of TValue)()
    End Operator

    ''' <summary>
    ''' toSuccessFailResult copies result, info, status, exception and error code, so mValue,
    ''' mCustomData and _Dictionary are not carried over by this conversion.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal v As SuccessFailResult(Of TValue)) As SuccessFailResult
        Return v.toSuccessFailResult()
    End Operator

    Public Shared ReadOnly Property mSuccessResult As SuccessFailResult(Of TValue)
        Get
            Return mSuccess
        End Get
    End Property

    ''' <summary>
    ''' The cached instance is handed out to any caller and can be changed through members such as
    ''' setFail. If its info is no longer empty or its result no longer success, a fresh instance
    ''' replaces it before it is returned; changes to other members are not checked here.
    ''' </summary>
    Public Shared ReadOnly Property mSuccess As SuccessFailResult(Of TValue)
        Get
            If Not String.IsNullOrEmpty(_SuccessResult.mInfo) OrElse _SuccessResult.mResult <> EMSuccessFail.success Then
                _SuccessResult = New SuccessFailResult(Of TValue)(EMSuccessFail.success, String.Empty)
            End If
            Return _SuccessResult
        End Get
    End Property

    Public Shared ReadOnly Property mFailResult As SuccessFailResult(Of TValue)
        Get
            Return mFail
        End Get
    End Property

    ''' <summary>
    ''' Same refresh rule as mSuccess, checking that the cached instance is still fail with empty
    ''' info.
    ''' </summary>
    Public Shared ReadOnly Property mFail As SuccessFailResult(Of TValue)
        Get
            If Not String.IsNullOrEmpty(_FailResult.mInfo) OrElse _FailResult.mResult <> EMSuccessFail.fail Then
                _FailResult = New SuccessFailResult(Of TValue)(EMSuccessFail.fail, String.Empty)
            End If
            Return _FailResult
        End Get
    End Property

    Public Shared ReadOnly Property mDoNothingResult As SuccessFailResult(Of TValue)
        Get
            Return mDoNothing
        End Get
    End Property

    ''' <summary>
    ''' Same refresh rule, checking for doNothing with empty info; the pipeline and filtrate helpers
    ''' hand out this instance.
    ''' </summary>
    Public Shared ReadOnly Property mDoNothing As SuccessFailResult(Of TValue)
        Get
            If Not String.IsNullOrEmpty(_DoNothingResult.mInfo) OrElse _DoNothingResult.mResult <> EMSuccessFail.doNothing Then
                _DoNothingResult = New SuccessFailResult(Of TValue)(EMSuccessFail.doNothing, String.Empty)
            End If
            Return _DoNothingResult
        End Get
    End Property

    ''' <summary>
    ''' Shared fields of a generic class exist once per constructed type, so SuccessFailResult(Of
    ''' Integer) and SuccessFailResult(Of String) each keep their own cached instances.
    ''' </summary>
    Private Shared _SuccessResult As New SuccessFailResult(Of TValue)(EMSuccessFail.success, String.Empty)
    Private Shared _FailResult As New SuccessFailResult(Of TValue)(EMSuccessFail.fail, String.Empty)
    Private Shared _DoNothingResult As New SuccessFailResult(Of TValue)(EMSuccessFail.doNothing, String.Empty)

    ''' <summary>
    ''' Each create* factory builds a new instance, apart from the Exception overloads below when
    ''' given Nothing; the shorter names are duplicates of the *Result names.
    ''' </summary>
    Public Shared Function createDoNothingResult(pInfo As String) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.doNothing, pInfo)
    End Function

    Public Shared Function createDoNothing(pInfo As String) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.doNothing, pInfo)
    End Function

    Public Shared Function createDoNothing() As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.doNothing, String.Empty)
    End Function

    Public Shared Function createDoNothing(pValue as TValue,pInfo As String) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.doNothing, pInfo,pValue)
    End Function

    Public Shared Function createFailResult(pInfo As String) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pInfo)
    End Function

    Public Shared Function createFail(pInfo As String) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pInfo)
    End Function

    Public Shared Function createFail(pInfo As String, pErrCode as String) As SuccessFailResult(Of TValue)
        ' The error code is set with an object initializer after the info constructor runs.
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pInfo) with {.mErrCode = pErrCode}
    End Function
    ''' <summary>
    ''' A Nothing exception returns the shared fail instance rather than a new one. Otherwise the
    ''' exception's Message becomes mInfo and the exception itself is kept in mException.
    ''' </summary>
    Public Shared Function createFailResult(pException As Exception) As SuccessFailResult(Of TValue)
        If pException IsNot Nothing Then
            Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pException.Message) With {
                .mException = pException
            }
        Else
            Return mFailResult
        End If
    End Function

    Public Shared Function createFail(pException As Exception) As SuccessFailResult(Of TValue)
        If pException IsNot Nothing Then
            Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pException.Message) With {
                .mException = pException
            }
        Else
            Return mFailResult
        End If
    End Function

    ''' <summary>
    ''' With a Nothing exception, a new fail instance is built instead of using mFailResult, so
    ''' writing mErrCode does not touch the shared instance.
    ''' </summary>
    Public Shared Function createFail(pException As Exception,pErrCode As String) As SuccessFailResult(Of TValue)
        If pException IsNot Nothing Then
            Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pException.Message) With {
                .mException = pException,
                .mErrCode = pErrCode
            }
        Else
            Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail) with{
                .mErrCode = pErrCode
            }
        End If
    End Function

    Public Shared Function createFailResult(pInfo As String, pException As Exception) As SuccessFailResult(Of TValue)
        Return createFailResultAutoConcat(pInfo, pException)
    End Function

    Public Shared Function createFail(pInfo As String, pException As Exception) As SuccessFailResult(Of TValue)
        Return createFailResultAutoConcat(pInfo, pException)
    End Function

    ''' <summary>
    ''' The info and exception message are joined with a colon. For example, "Save" and a message
    ''' "denied" give "Save:denied". VB's &amp; treats a Nothing pInfo as empty, giving ":denied".
    ''' With no exception, this falls back to a fail that carries only pInfo.
    ''' </summary>
    Public Shared Function createExceptionFail(pInfo As String, pException As Exception) As SuccessFailResult(Of TValue)
        If pException IsNot Nothing Then
            Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pInfo & ":" & pException.Message) With {
                .mException = pException
            }
        Else
            Return createFailResult(pInfo)
        End If
    End Function


    ''' <summary>
    ''' Same behaviour as createExceptionFail; createFailResult(pInfo, pException) and
    ''' createFail(pInfo, pException) both route here.
    ''' </summary>
    Public Shared Function createFailResultAutoConcat(pInfo As String, pException As Exception) As SuccessFailResult(Of TValue)
        If pException IsNot Nothing Then
            Return New SuccessFailResult(Of TValue)(EMSuccessFail.fail, pInfo & ":" & pException.Message) With {
                .mException = pException
            }
        Else
            Return createFailResult(pInfo)
        End If
    End Function

    ''' <summary>
    ''' Info is left to the base constructor's default, because only the result and the value are
    ''' passed.
    ''' </summary>
    Public Shared Function createSuccessResult(pValue As TValue) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.success, pValue)
    End Function

    Public Shared Function createSuccess(pValue As TValue) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.success, pValue)
    End Function


    ''' <summary>
    ''' The status is set by the object initializer after construction. The (result, status, value)
    ''' constructor would give the same state.
    ''' </summary>
    Public Shared Function createSuccessResult(pValue As TValue, pNext As EMNextStep) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.success, pValue) With {.mStatus = pNext}
    End Function

    Public Shared Function createSuccess(pValue As TValue, pNext As EMNextStep) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(EMSuccessFail.success, pValue) With {.mStatus = pNext}
    End Function

    Public Function toISuccessFailResult() As ISuccessFailResult Implements ISuccessFailResult(Of TValue).toISuccessFailResult
        Return toSuccessFailResult()
    End Function

    Public Function toSuccessFailResult() As SuccessFailResult
        Return New SuccessFailResult(Me.mResult, Me.mInfo) With {.mStatus = Me.mStatus, .mException = Me.mException, .mErrCode = Me.mErrCode}
    End Function

    Public Function toISuccessFailResult(Of TValue2)(pValue As TValue2) As ISuccessFailResult(Of TValue2) _
            Implements ISuccessFailResult(Of TValue).toISuccessFailResult

        Return toSuccessFailResult(Of TValue2)(pValue)
    End Function

    ''' <summary>
    ''' Builds a result of another value type with the same outcome, info, status, exception, error
    ''' code, mCustomData and _Dictionary, and pValue as the new value.
    ''' </summary>
    Public Function toSuccessFailResult(Of TValue2)(pValue As TValue2) As SuccessFailResult(Of TValue2)
        Return New SuccessFailResult(Of TValue2)(Me.mResult, Me.mInfo, pValue) With {
        .mStatus = Me.mStatus,
        .mException = Me.mException,
        .mErrCode = Me.mErrCode,
        .mCustomData = Me.mCustomData,
        ._Dictionary = Me._Dictionary
        }
    End Function


    ''' <summary>
    ''' Passing Nothing as the value gives the default of TValue2, such as 0 for Integer or Nothing
    ''' for reference types.
    ''' </summary>
    Public Function toSuccessFailResult(Of TValue2)() As SuccessFailResult(Of TValue2)
        Return New SuccessFailResult(Of TValue2)(Me.mResult, Me.mInfo, Nothing) With {
        .mStatus = Me.mStatus,
        .mException = Me.mException,
        .mErrCode = Me.mErrCode,
        .mCustomData = Me.mCustomData,
        ._Dictionary = Me._Dictionary
        }
    End Function


    ''' <summary>
    ''' success maps to isYes, fail to isNo, and anything else to doesNothing; all other shared
    ''' fields are copied except the value.
    ''' </summary>
    Public Function toYesNoResult() As YesNoResult
        Dim r As New YesNoResult()
        Select Case mResult
            Case EMSuccessFail.success
                r.mResult = EMYesNo.isYes
            Case EMSuccessFail.fail
                r.mResult = EMYesNo.isNo
            Case Else
                r.mResult = EMYesNo.doesNothing
        End Select
        r.mInfo = mInfo
        r.mStatus = mStatus
        r.mErrCode = mErrCode
        r.mException = mException
        r.mCustomData = mCustomData
        r._Dictionary = Me._Dictionary
        Return r.getSelf()
    End Function

    ''' <summary>
    ''' Same mapping as toYesNoResult, with mValue also copied.
    ''' </summary>
    Public Function toYesNoResultWithValue() As YesNoResult(Of TValue)
        Dim r As New YesNoResult(Of TValue)()
        Select Case mResult
            Case EMSuccessFail.success
                r.mResult = EMYesNo.isYes
            Case EMSuccessFail.fail
                r.mResult = EMYesNo.isNo
            Case Else
                r.mResult = EMYesNo.doesNothing
        End Select
        r.mInfo = mInfo
        r.mStatus = mStatus
        r.mValue = mValue
        r.mErrCode = mErrCode
        r.mException = mException
        r.mCustomData = mCustomData
        r._Dictionary = _Dictionary
        Return r.getSelf()
    End Function

    ''' <summary>
    ''' success maps to OK, fail to Cancel, and anything else to none.
    ''' </summary>
    Public Function toOKCancelResult() As OKCancelResult
        Dim r As New OKCancelResult()
        Select Case mResult
            Case EMSuccessFail.success
                r.mResult = EMOKCancel.OK
            Case EMSuccessFail.fail
                r.mResult = EMOKCancel.Cancel
            Case Else
                r.mResult = EMOKCancel.none
        End Select
        r.mInfo = mInfo
        r.mStatus = mStatus
        r.mErrCode = mErrCode
        r.mException = mException
        r.mCustomData = mCustomData
        r._Dictionary = Me._Dictionary
        Return r.getSelf()
    End Function

    Public Function toOKCancelResultWithValue() As OKCancelResult(Of TValue)
        Dim r As New OKCancelResult(Of TValue)()
        Select Case mResult
            Case EMSuccessFail.success
                r.mResult = EMOKCancel.OK
            Case EMSuccessFail.fail
                r.mResult = EMOKCancel.Cancel
            Case Else
                r.mResult = EMOKCancel.none
        End Select
        r.mInfo = mInfo
        r.mStatus = mStatus
        r.mValue = mValue
        r.mErrCode = mErrCode
        r.mException = mException
        r.mCustomData = mCustomData
        r._Dictionary = Me._Dictionary
        Return r.getSelf()
    End Function

    ''' <summary>
    ''' The outcome and info go through the NextStepResult factory; this method then copies only
    ''' exception and error code, so status, value and custom data are not set here.
    ''' </summary>
    Public Function toNextStepEndResult() As NextStepResult
        Dim r As NextStepResult = NextStepResult.createEndResult(mResult, mInfo)
        r.mException = mException
        r.mErrCode = mErrCode
        Return r.getSelf()
    End Function

    Public Function toNextStepContinueResult() As NextStepResult
        Dim r As NextStepResult = NextStepResult.createContinueResult(mResult, mInfo)
        r.mException = mException
        r.mErrCode = mErrCode
        Return r.getSelf()
    End Function

    ''' <summary>
    ''' EMEndContinue.EndProcess fixes the step; the result, value, info, exception and error code
    ''' come from this instance.
    ''' </summary>
    Public Function toProcessEndValueResult() As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.EndProcess, MyBase.mResult, mValue, MyBase.mInfo) With {
            .mException = mException,
            .mErrCode = mErrCode
        }
    End Function

    Public Function toProcessContinueValueResult() As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.continueNext, MyBase.mResult, mValue, MyBase.mInfo) With {
            .mException = mException,
            .mErrCode = mErrCode
        }
    End Function

    ''' <summary>
    ''' success maps to handleOK, fail to handleFail, and doNothing to handleCancel. mCustomData and
    ''' _Dictionary are not copied by this method.
    ''' </summary>
    Public Function toHandleResult() As HandleResult
        Dim r As New HandleResult()
        Select Case mResult
            Case EMSuccessFail.success
                r.mResult = EMHandleResult.handleOK
            Case EMSuccessFail.fail
                r.mResult = EMHandleResult.handleFail
            Case Else
                r.mResult = EMHandleResult.handleCancel
        End Select
        r.mException = mException
        r.mStatus = mStatus
        r.mErrCode = mErrCode
        r.mInfo = mInfo
        Return r.getSelf()
    End Function

    ''' <summary>
    ''' Folds mSubItems into this instance so that any success makes the whole result success. Fail
    ''' beats only doNothing, and doNothing keeps updating info only while the result is still
    ''' doNothing. For example, [fail "a", doNothing "b", success "c"] ends as success with info
    ''' "c".
    ''' </summary>
    Public Function collectSubItemListAnySuccess() As SuccessFailResult(Of TValue)
        ' The result is reset before the empty check, so with no sub-items it becomes doNothing
        ' while mInfo and mStatus stay unchanged.
        mResult = EMSuccessFail.doNothing
        Dim vIsFirst As Boolean = True
        If mSubItems.Count <= 0 Then
            Return Me
        End If
        Dim vSubInfoStr As New Text.StringBuilder
        For Each vItem As SuccessFailResult(Of TValue) In mSubItems
            ' Each item contributes its own collected sub-list text when it has one, otherwise its
            ' info. Items with neither add no line, and the combined text is appended once after
            ' the loop.
            If Not String.IsNullOrEmpty(vItem.mSubListInfo) Then
                vSubInfoStr.AppendLine(vItem.mSubListInfo)
            ElseIf Not String.IsNullOrEmpty(vItem.mInfo) Then
                vSubInfoStr.AppendLine(vItem.mInfo)
            End If
            '第一个要判断的项目，成功、失败、无动作均直接赋值
            If vIsFirst Then
                mResult = vItem.mResult
                mInfo = vItem.mInfo
                mStatus = vItem.mStatus
                vIsFirst = False
                Continue For
            End If

            ' After the first item, only a change of outcome updates mInfo and mStatus is not
            ' touched again, so the info reflects the item that set the final outcome.
            If vItem.mResult = EMSuccessFail.success Then
                If mResult <> EMSuccessFail.success Then
                    mResult = EMSuccessFail.success
                    mInfo = vItem.mInfo
                End If
            ElseIf vItem.mResult = EMSuccessFail.fail Then
                If mResult = EMSuccessFail.doNothing Then
                    mResult = EMSuccessFail.fail
                    mInfo = vItem.mInfo
                End If
            ElseIf vItem.mResult = EMSuccessFail.doNothing Then
                If mResult = EMSuccessFail.doNothing Then
                    mInfo = vItem.mInfo
                End If
            End If
        Next
        appendSubListInfoLine(vSubInfoStr.ToString)
        Return Me
    End Function

    ''' <summary>
    ''' Any fail wins, doNothing beats success, and a success only refreshes info while everything
    ''' so far has succeeded. For example, [success "a", doNothing "b", success "c"] ends as
    ''' doNothing with info "b". With no sub-items the result is doNothing.
    ''' </summary>
    Public Function collectSubItemListAnyFailOrDoNothing() As SuccessFailResult(Of TValue)
        mResult = EMSuccessFail.doNothing

        Dim vIsFirst = True
        If mSubItems.Count <= 0 Then
            Return Me
        End If
        Dim vSubInfoStr As New Text.StringBuilder
        For Each vItem As SuccessFailResult(Of TValue) In mSubItems
            If Not String.IsNullOrEmpty(vItem.mSubListInfo) Then
                vSubInfoStr.AppendLine(vItem.mSubListInfo)
            ElseIf Not String.IsNullOrEmpty(vItem.mInfo) Then
                vSubInfoStr.AppendLine(vItem.mInfo)
            End If
            '第一个要判断的项目，成功、失败、无动作均直接赋值
            If vIsFirst Then
                mResult = vItem.mResult
                mInfo = vItem.mInfo
                mStatus = vItem.mStatus
                vIsFirst = False
                Continue For
            End If

            ' Once the result is fail, later items of any kind change neither result nor info, so
            ' the first fail's info is kept.
            If vItem.mResult = EMSuccessFail.fail Then
                If mResult <> EMSuccessFail.fail Then
                    mResult = EMSuccessFail.fail
                    mInfo = vItem.mInfo
                End If
            ElseIf vItem.mResult = EMSuccessFail.doNothing Then
                If mResult = EMSuccessFail.success Then
                    mResult = EMSuccessFail.doNothing
                    mInfo = vItem.mInfo
                End If
            ElseIf vItem.mResult = EMSuccessFail.success Then
                If mResult = EMSuccessFail.success Then
                    mInfo = vItem.mInfo
                End If
            End If
        Next
        appendSubListInfoLine(vSubInfoStr.ToString)
        Return Me
    End Function

    ''' <summary>
    ''' The result starts as success, so an empty mSubItems yields success. Any fail wins, and each
    ''' later success overwrites the info until a fail is seen. doNothing items after the first are
    ''' ignored. For example, [doNothing "a", success "b"] ends as success "b", and [success "a",
    ''' doNothing "b"] stays success "a".
    ''' </summary>
    Public Function collectSubItemListAnyFail() As SuccessFailResult(Of TValue)
        mResult = EMSuccessFail.success
        Dim vIsFirst As Boolean = True
        If mSubItems.Count <= 0 Then
            Return Me
        End If
        Dim vSubInfoStr As New Text.StringBuilder
        For Each vItem As SuccessFailResult(Of TValue) In mSubItems
            If Not String.IsNullOrEmpty(vItem.mSubListInfo) Then
                vSubInfoStr.AppendLine(vItem.mSubListInfo)
            ElseIf Not String.IsNullOrEmpty(vItem.mInfo) Then
                vSubInfoStr.AppendLine(vItem.mInfo)
            End If
            '第一个要判断的项目，成功、失败、无动作均直接赋值
            If vIsFirst Then
                ' The first item is copied as is, so a lone doNothing sub-item leaves the whole
                ' result doNothing despite the success default above.
                mResult = vItem.mResult
                mInfo = vItem.mInfo
                mStatus = vItem.mStatus
                vIsFirst = False
                Continue For
            End If
            If vItem.mResult = EMSuccessFail.fail Then
                If mResult <> EMSuccessFail.fail Then
                    mResult = EMSuccessFail.fail
                    mInfo = vItem.mInfo
                End If
            ElseIf vItem.mResult = EMSuccessFail.success Then
                If mResult <> EMSuccessFail.fail Then
                    mResult = EMSuccessFail.success
                    mInfo = vItem.mInfo
                End If
            End If
        Next
        appendSubListInfoLine(vSubInfoStr.ToString)
        Return Me
    End Function
End Class
