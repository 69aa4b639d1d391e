' Wraps an operation outcome (success, failure or do-nothing) together with optional info text,
' exception, error code, next-step status, integer value and callback, and supplies shared helpers
' that chain handlers over such results. The doFuncList* methods call a list of handler delegates
' in order. Most of them stop at the first result that is not a success, while the WhenNotFailed
' variants stop only on a failure, and some variants then pass the final result to a success or
' fail callback. The older FuncThen* methods branch on one prior result to a single success or
' fail handler, and several of them forward to the Integer-typed base class. Shared success, fail
' and do-nothing instances come from mSuccess, mFail and mDoNothing, and each is rebuilt when a
' holder has changed its info text or state. The create* factories build fresh instances with the
' chosen state and extra members.
Imports System.Threading

Imports Mana.Contracts.Share
Imports Newtonsoft.Json

''' <summary>
''' update 2.2.4:
'''     添加 doFuncList / FuncThenAct / FuncThenFunc系列的方法与范型版本
'''     异常捕捉时 mException会保存所有抛出的exception
'''         mException成员获取时会打印Exception的详细堆栈, prop InnerException也会一并打印
'''     更新exception构造函数, ctor会构造自身的mException成员设置为从参数中传入的exception
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class SuccessFailResult
    Inherits SuccessFailResult(Of Integer)
    Implements ISuccessFailResult

    ''' <summary>
    ''' Leaves every member at its base-class default. Because of the JsonObject OptIn attribute,
    ''' Json.NET writes only members that carry JsonProperty, and this class declares none itself.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes the state to the base constructor with no info text. The factories below use this
    ''' form when they only set mStatus, mValue, mErrCode or mCallBack afterwards.
    ''' </summary>
    Public Sub New(pResult As EMSuccessFail)
        MyBase.New(pResult)
    End Sub

    Public Sub New(pResult As EMSuccessFail, pInfo As String)
        MyBase.New(pResult, pInfo)
    End Sub

    ''' <summary>
    ''' Returns this same instance, not a copy, so a lambda or method group that must yield a
    ''' SuccessFailResult can hand back the object it was called on.
    ''' </summary>
    Public Function getSelf() As SuccessFailResult
        Return Me
    End Function

    ''' <summary>
    ''' Calls every handler with the same pValue for as long as the results stay successful. For
    ''' example, with a successful pPrevResult and handlers A, B and C: A returns success and B
    ''' returns DoNothingResult, so B's result comes back and C never runs. A failed or do-nothing
    ''' pPrevResult, or an empty list, is returned untouched without calling anything. A Nothing
    ''' pPrevResult yields the shared do-nothing result.
    ''' </summary>
    Public Shared Function doFuncListWithValue(Of T)(pPrevResult As SuccessFailResult, pValue As T, ParamArray pNextHandler() As Func(Of T, SuccessFailResult)) As SuccessFailResult
        ' Debug.Assert runs only in Debug builds, so in Release the If chain below is what handles
        ' a Nothing prior result or an empty handler list.
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        If pPrevResult Is Nothing Then
            Return mDoNothingResult
        ElseIf pPrevResult.mResult = EMSuccessFail.SuccessResult AndAlso pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            ' Seeding with pPrevResult means that, if every entry in the list is Nothing, the
            ' incoming success result is what gets returned.
            Dim _Result As SuccessFailResult = pPrevResult
            For Each _Handler As Func(Of T, SuccessFailResult) In pNextHandler
                ' Nothing entries in the ParamArray are skipped rather than treated as failures.
                If _Handler IsNot Nothing Then
                    _Result = _Handler.Invoke(pValue)
                    ' Each handler must return an object, because its mResult is read at once. Any
                    ' state other than SuccessResult, DoNothingResult included, ends the chain and
                    ' is returned as it is.
                    If _Result.mResult <> EMSuccessFail.SuccessResult Then
                        Return _Result
                    End If
                End If
            Next
            Return _Result
        Else
            Return pPrevResult
        End If
    End Function

    ''' <summary>
    ''' Runs the chain through doFuncListWithValue and gives any non-success outcome to
    ''' pFailHandler. The fail handler's own return value is discarded, so the caller always gets
    ''' the chain's result. The handler also fires when pPrevResult was already failed, do-nothing
    ''' or Nothing, because the chain then hands that result (or the shared do-nothing result)
    ''' straight back.
    ''' </summary>
    Public Shared Function doFuncListWithFailHandler(Of T)(pPrevResult As SuccessFailResult, pValue As T, pFailHandler As Func(Of SuccessFailResult, SuccessFailResult), ParamArray pNextHandler() As Func(Of T, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        Dim _Result As SuccessFailResult = doFuncListWithValue(Of T)(pPrevResult, pValue, pNextHandler)
        If _Result.mResult <> EMSuccessFail.SuccessResult AndAlso pFailHandler IsNot Nothing Then
            pFailHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Same flow as the Func-based overload above, but takes an Action for a fail callback that
    ''' produces nothing.
    ''' </summary>
    Public Shared Function doFuncListWithFailHandler(Of T)(pPrevResult As SuccessFailResult, pValue As T, pFailHandler As Action(Of SuccessFailResult), ParamArray pNextHandler() As Func(Of T, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        Dim _Result As SuccessFailResult = doFuncListWithValue(Of T)(pPrevResult, pValue, pNextHandler)
        If _Result.mResult <> EMSuccessFail.SuccessResult AndAlso pFailHandler IsNot Nothing Then
            pFailHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' After the chain exactly one callback can run, and it receives the chain's result, which is
    ''' then returned. The success callback runs only for SuccessResult, while the fail callback
    ''' takes FailResult and DoNothingResult alike.
    ''' </summary>
    Public Shared Function doFuncListWithSuccessFailHandler(Of T)(pPrevResult As SuccessFailResult, pValue As T, pSuccessHandler As Action(Of SuccessFailResult), pFailHandler As Action(Of SuccessFailResult), ParamArray pNextHandler() As Func(Of T, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        Dim _Result As SuccessFailResult = doFuncListWithValue(Of T)(pPrevResult, pValue, pNextHandler)
        If _Result.mResult = EMSuccessFail.SuccessResult Then
            If pSuccessHandler IsNot Nothing Then
                pSuccessHandler.Invoke(_Result)
            End If
        ElseIf pFailHandler IsNot Nothing Then
            pFailHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Argument-free form of doFuncListWithValue. It follows the same stop-at-first-non-success
    ''' rule and the same pass-through of a failed, do-nothing or Nothing prior result, but the
    ''' handlers take no parameter.
    ''' </summary>
    Public Shared Function doFuncListBasic(pPrevResult As SuccessFailResult, ParamArray pNextHandler() As Func(Of SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        If pPrevResult Is Nothing Then
            Return mDoNothingResult
        ElseIf pPrevResult.mResult = EMSuccessFail.SuccessResult AndAlso pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim _Result As SuccessFailResult = pPrevResult
            For Each _Handler As Func(Of SuccessFailResult) In pNextHandler
                If _Handler IsNot Nothing Then
                    _Result = _Handler.Invoke()
                    If _Result.mResult <> EMSuccessFail.SuccessResult Then
                        Return _Result
                    End If
                End If
            Next
            Return _Result
        Else
            Return pPrevResult
        End If
    End Function

    ''' <summary>
    ''' Applies the argument-free chain, then calls pFailHandler for any non-success outcome before
    ''' returning that outcome unchanged.
    ''' </summary>
    Public Shared Function doFuncListWithFailHandler(pPrevResult As SuccessFailResult, pFailHandler As Action(Of SuccessFailResult), ParamArray pNextHandler() As Func(Of SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        Dim _Result As SuccessFailResult = doFuncListBasic(pPrevResult, pNextHandler)
        If _Result.mResult <> EMSuccessFail.SuccessResult AndAlso pFailHandler IsNot Nothing Then
            pFailHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Argument-free counterpart of the success/fail dispatcher above. DoNothingResult is routed to
    ''' pFailHandler here as well.
    ''' </summary>
    Public Shared Function doFuncListWithSuccessFailHandler(pPrevResult As SuccessFailResult, pSuccessHandler As Action(Of SuccessFailResult), pFailHandler As Action(Of SuccessFailResult), ParamArray pNextHandler() As Func(Of SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        Dim _Result As SuccessFailResult = doFuncListBasic(pPrevResult, pNextHandler)
        If _Result.mResult = EMSuccessFail.SuccessResult Then
            If pSuccessHandler IsNot Nothing Then
                pSuccessHandler.Invoke(_Result)
            End If
        ElseIf pFailHandler IsNot Nothing Then
            pFailHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Pipeline form: each handler receives the result of the handler before it, and the first one
    ''' receives pPrevResult itself. For example, with a successful P and handlers F then G, G is
    ''' called with F(P) and its return is the answer. If F(P) is not a success, G is skipped and
    ''' F(P) is returned.
    ''' </summary>
    Public Shared Function doFuncListBasic(pPrevResult As SuccessFailResult, ParamArray pNextHandler() As Func(Of SuccessFailResult, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        If pPrevResult Is Nothing Then
            Return mDoNothingResult
        ElseIf pPrevResult.mResult = EMSuccessFail.SuccessResult AndAlso pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim _Result As SuccessFailResult = pPrevResult
            For Each _Handler As Func(Of SuccessFailResult, SuccessFailResult) In pNextHandler
                If _Handler IsNot Nothing Then
                    ' _Result is both the input and the output, so a Nothing entry leaves the
                    ' previous result in place for the next handler.
                    _Result = _Handler.Invoke(_Result)
                    If _Result.mResult <> EMSuccessFail.SuccessResult Then
                        Return _Result
                    End If
                End If
            Next
            Return _Result
        Else
            Return pPrevResult
        End If
    End Function

    ''' <summary>
    ''' Pipeline chain followed by a fail callback whose return value is ignored. The failing or
    ''' do-nothing chain result is what reaches the caller.
    ''' </summary>
    Public Shared Function doFuncListWithFailHandler(pPrevResult As SuccessFailResult, pFailHandler As Func(Of SuccessFailResult, SuccessFailResult), ParamArray pNextHandler() As Func(Of SuccessFailResult, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pPrevResult IsNot Nothing, "参数pPrevResult不能为Null")
        Debug.Assert(pNextHandler IsNot Nothing, "参数pNextHandler不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "参数pNextHandler不能为空")
        Dim _Result As SuccessFailResult = doFuncListBasic(pPrevResult, pNextHandler)
        If _Result.mResult <> EMSuccessFail.SuccessResult AndAlso pFailHandler IsNot Nothing Then
            pFailHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' There is no prior result here: handlers run in order and only FailResult stops them, so a
    ''' DoNothingResult in the middle lets the rest run. pSuccessHandler then receives the last
    ''' result even if it is DoNothingResult. For example, if handlers return Success, DoNothing and
    ''' Success, all three run and the success callback gets the third result.
    ''' </summary>
    Public Shared Function doFuncListWhenNotFailed(pSuccessHandler As Action(Of SuccessFailResult), pFailHandler As Action(Of SuccessFailResult), ParamArray pHandlerList() As Func(Of SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pHandlerList IsNot Nothing, "参数pHandlerList不能为Null")
        ' A Nothing or empty list returns the shared do-nothing result before either callback is
        ' considered, so neither callback fires.
        If pHandlerList Is Nothing OrElse pHandlerList.Count() <= 0 Then
            Return mDoNothingResult
        End If
        ' Starting from the shared do-nothing instance means that, if every entry is Nothing, the
        ' success callback receives that shared object and it is returned. Changing its info or
        ' state makes the next mDoNothing read build a new one.
        Dim _Result As SuccessFailResult = mDoNothing
        For Each _Handler As Func(Of SuccessFailResult) In pHandlerList
            If _Handler IsNot Nothing Then
                _Result = _Handler.Invoke()
                If _Result.mResult = EMSuccessFail.FailResult Then
                    If pFailHandler IsNot Nothing Then
                        pFailHandler.Invoke(_Result)
                    End If
                    Return _Result
                End If
            End If
        Next
        If pSuccessHandler IsNot Nothing Then
            pSuccessHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Stricter twin of doFuncListWhenNotFailed: any result other than SuccessResult calls
    ''' pFailHandler and ends the run. The success callback therefore fires only when every
    ''' non-Nothing handler succeeded, or with the shared do-nothing result when all entries were
    ''' Nothing.
    ''' </summary>
    Public Shared Function doFuncListWhenSuccess(pSuccessHandler As Action(Of SuccessFailResult), pFailHandler As Action(Of SuccessFailResult), ParamArray pHandlerList() As Func(Of SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pHandlerList IsNot Nothing, "参数pHandlerList不能为Null")
        If pHandlerList Is Nothing OrElse pHandlerList.Count() <= 0 Then
            Return mDoNothingResult
        End If
        Dim _Result As SuccessFailResult = mDoNothing
        For Each _Handler As Func(Of SuccessFailResult) In pHandlerList
            If _Handler IsNot Nothing Then
                _Result = _Handler.Invoke()
                If _Result.mResult <> EMSuccessFail.SuccessResult Then
                    If pFailHandler IsNot Nothing Then
                        pFailHandler.Invoke(_Result)
                    End If
                    Return _Result
                End If
            End If
        Next
        If pSuccessHandler IsNot Nothing Then
            pSuccessHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Pipeline version of doFuncListWhenNotFailed: each handler gets the previous result, and the
    ''' first gets the shared do-nothing instance. Only FailResult stops the run.
    ''' </summary>
    Public Shared Function doFuncListWhenNotFailed(pSuccessHandler As Action(Of SuccessFailResult), pFailHandler As Action(Of SuccessFailResult), ParamArray pHandlerList() As Func(Of SuccessFailResult, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pHandlerList IsNot Nothing, "参数pHandlerList不能为Null")
        If pHandlerList Is Nothing OrElse pHandlerList.Count() <= 0 Then
            Return mDoNothingResult
        End If
        Dim _Result As SuccessFailResult = mDoNothing
        For Each _Handler As Func(Of SuccessFailResult, SuccessFailResult) In pHandlerList
            If _Handler IsNot Nothing Then
                ' The first handler is passed the shared do-nothing object. A handler that edits
                ' its argument's info or state, instead of returning a new result, makes
                ' mDoNothing rebuild its instance on the next read.
                _Result = _Handler.Invoke(_Result)
                If _Result.mResult = EMSuccessFail.FailResult Then
                    If pFailHandler IsNot Nothing Then
                        pFailHandler.Invoke(_Result)
                    End If
                    Return _Result
                End If
            End If
        Next
        If pSuccessHandler IsNot Nothing Then
            pSuccessHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Pipeline version of doFuncListWhenSuccess. A DoNothingResult from any handler goes to
    ''' pFailHandler and is returned.
    ''' </summary>
    Public Shared Function doFuncListWhenSuccess(pSuccessHandler As Action(Of SuccessFailResult), pFailHandler As Action(Of SuccessFailResult), ParamArray pHandlerList() As Func(Of SuccessFailResult, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pHandlerList IsNot Nothing, "参数pHandlerList不能为Null")
        If pHandlerList Is Nothing OrElse pHandlerList.Count() <= 0 Then
            Return mDoNothingResult
        End If
        Dim _Result As SuccessFailResult = mDoNothing
        For Each _Handler As Func(Of SuccessFailResult, SuccessFailResult) In pHandlerList
            If _Handler IsNot Nothing Then
                _Result = _Handler.Invoke(_Result)
                If _Result.mResult <> EMSuccessFail.SuccessResult Then
                    If pFailHandler IsNot Nothing Then
                        pFailHandler.Invoke(_Result)
                    End If
                    Return _Result
                End If
            End If
        Next
        If pSuccessHandler IsNot Nothing Then
            pSuccessHandler.Invoke(_Result)
        End If
        Return _Result
    End Function

    ''' <summary>
    ''' Callback-free run that stops only on FailResult and otherwise returns the last handler's
    ''' result. With no entries, or only Nothing entries, the shared do-nothing result comes back.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenNotFailed(ParamArray pNextHandler() As Func(Of SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "执行doFuncListSimple的参数不能为空")
        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim _Result As SuccessFailResult = mDoNothingResult
            For Each _Handler As Func(Of SuccessFailResult) In pNextHandler
                If _Handler IsNot Nothing Then
                    _Result = _Handler.Invoke()
                    If _Result.mResult = EMSuccessFail.FailResult Then
                        Return _Result
                    End If
                End If
            Next
            Return _Result
        Else
            Return mDoNothingResult
        End If
    End Function

    ''' <summary>
    ''' Pipeline variant of the call above: the first handler receives the shared do-nothing result
    ''' and each later one receives the result before it.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenNotFailed(ParamArray pNextHandler() As Func(Of SuccessFailResult, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "执行doFuncListSimple的参数不能为空")
        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim _Result As SuccessFailResult = mDoNothingResult
            For Each _Handler As Func(Of SuccessFailResult, SuccessFailResult) In pNextHandler
                If _Handler IsNot Nothing Then
                    _Result = _Handler.Invoke(_Result)
                    If _Result.mResult = EMSuccessFail.FailResult Then
                        Return _Result
                    End If
                End If
            Next
            Return _Result
        Else
            Return mDoNothingResult
        End If
    End Function

    ''' <summary>
    ''' Same as doFuncListSimpleWhenNotFailed, except that DoNothingResult also stops the run. A
    ''' returned DoNothingResult may therefore come from a handler or mean that no handler was
    ''' called.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenSuccess(ParamArray pNextHandler() As Func(Of SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "执行doFuncListSimple的参数不能为空")
        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim _Result As SuccessFailResult = mDoNothingResult
            For Each _Handler As Func(Of SuccessFailResult) In pNextHandler
                If _Handler IsNot Nothing Then
                    _Result = _Handler.Invoke()
                    If _Result.mResult <> EMSuccessFail.SuccessResult Then
                        Return _Result
                    End If
                End If
            Next
            Return _Result
        Else
            Return mDoNothingResult
        End If
    End Function

    ''' <summary>
    ''' Pipeline form of doFuncListSimpleWhenSuccess: results are threaded from handler to handler,
    ''' starting from the shared do-nothing instance, and the first non-success ends it.
    ''' </summary>
    Public Shared Function doFuncListSimpleWhenSuccess(ParamArray pNextHandler() As Func(Of SuccessFailResult, SuccessFailResult)) As SuccessFailResult
        Debug.Assert(pNextHandler IsNot Nothing, "执行doFuncListSimple的参数不能为Null")
        Debug.Assert(pNextHandler.Count() > 0, "执行doFuncListSimple的参数不能为空")
        If pNextHandler IsNot Nothing AndAlso pNextHandler.Length > 0 Then
            Dim _Result As SuccessFailResult = mDoNothingResult
            For Each _Handler As Func(Of SuccessFailResult, SuccessFailResult) In pNextHandler
                If _Handler IsNot Nothing Then
                    _Result = _Handler.Invoke(_Result)
                    If _Result.mResult <> EMSuccessFail.SuccessResult Then
                        Return _Result
                    End If
                End If
            Next
            Return _Result
        Else
            Return mDoNothingResult
        End If
    End Function

#Region "上一次的方法"
    ''' <summary>
    ''' 上一次的方法， 删除了 多重param的, 
    ''' 1. 多重高阶函数不好阅读, 
    ''' 2. error handler难以定位
    ''' </summary>
    ''' <remarks></remarks>



    Public Shared Function FuncThenFunc(pPrevResult As SuccessFailResult,
                                        pSuccessHandler As Func(Of SuccessFailResult),
                                        pFailHandler As Func(Of SuccessFailResult)) As SuccessFailResult

#Disable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
        Return SuccessFailResult(Of Integer).FuncThenFunc(pPrevResult, pSuccessHandler, pFailHandler)
#Enable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
    End Function
    '2.1.18
    Public Shared Function FuncThenFunc(pPrevResult As SuccessFailResult,
                                        pSuccessHandler As Func(Of SuccessFailResult)) As SuccessFailResult

#Disable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
        ' The two-argument form forwards to the base FuncThenSuccessFunc rather than FuncThenFunc,
        ' so there is no fail branch to supply.
        Return SuccessFailResult(Of Integer).FuncThenSuccessFunc(pPrevResult, pSuccessHandler)
#Enable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
    End Function

    ''' <summary>
    ''' Branches on pPrevResult. On success it calls pSuccessHandler with pValue1 and returns that
    ''' result if it is successful, or returns pPrevResult when there is no success handler.
    ''' Otherwise, and whenever pPrevResult is not a success, the parameterless pFailHandler runs
    ''' and its return replaces the result. Without a fail handler, the failing result is returned.
    ''' pPrevResult must not be Nothing, since its mResult is read first.
    ''' </summary>
    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenFuncWithValue(Of T1)(pPrevResult As SuccessFailResult, pSuccessHandler As Func(Of T1, SuccessFailResult), pFailHandler As Func(Of SuccessFailResult), pValue1 As T1) As SuccessFailResult
        If pPrevResult.mResult = EMSuccessFail.SuccessResult Then
            If pSuccessHandler Is Nothing Then Return pPrevResult
            Dim _Result As SuccessFailResult = pSuccessHandler.Invoke(pValue1)
            If _Result.mResult = EMSuccessFail.SuccessResult Then
                Return _Result
            End If
            If pFailHandler IsNot Nothing Then
                ' The fail handler takes no argument, so it cannot see which result failed.
                ' FuncThenFuncWithValue2 passes that result along instead.
                Return pFailHandler.Invoke()
            End If
            Return _Result
        Else
            If pPrevResult.mResult <> EMSuccessFail.SuccessResult Then
                If pFailHandler IsNot Nothing Then
                    Return pFailHandler.Invoke()
                End If
            End If
            Return pPrevResult
        End If
    End Function
    ''' <summary>
    ''' 若Prev Success,  先Success Handler再 Fail Handler(若存在)
    ''' 若Prev Fail, 直接 Fail Handler(若存在)
    ''' </summary>
    ''' <typeparam name="T1"></typeparam>
    ''' <param name="pPrevResult"></param>
    ''' <param name="pSuccessHandler"></param>
    ''' <param name="pFailHandler"></param>
    ''' <param name="pValue1"></param>
    ''' <returns></returns>
    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenFuncWithValue2(Of T1)(pPrevResult As SuccessFailResult, pSuccessHandler As Func(Of T1, SuccessFailResult), pFailHandler As Func(Of SuccessFailResult, SuccessFailResult), pValue1 As T1) As SuccessFailResult

        ' Differs from FuncThenFuncWithValue only in passing the failing result, whether the
        ' success handler's or pPrevResult, to pFailHandler, whose return then becomes the answer.
        If pPrevResult.mResult = EMSuccessFail.SuccessResult Then
            If pSuccessHandler Is Nothing Then Return pPrevResult
            Dim _Result As SuccessFailResult = pSuccessHandler.Invoke(pValue1)
            If _Result.mResult = EMSuccessFail.SuccessResult Then
                Return _Result
            Else
                If pFailHandler IsNot Nothing Then Return pFailHandler.Invoke(_Result)
            End If
            Return _Result
        Else
            If pPrevResult.mResult <> EMSuccessFail.SuccessResult Then
                If pFailHandler IsNot Nothing Then
                    Return pFailHandler.Invoke(pPrevResult)
                End If
            End If
            Return pPrevResult
        End If
    End Function

    '以下是先验函数， 不推荐使用，分行写程序更易读
    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenFuncWithValue(Of T1)(pPrevResult As SuccessFailResult, pSuccessHandler As Func(Of T1, SuccessFailResult), pValue1 As T1) As SuccessFailResult

        ' Passing Nothing as the fail handler means a failing result comes back unchanged from
        ' FuncThenFuncWithValue2.
        Return FuncThenFuncWithValue2(Of T1)(pPrevResult, pSuccessHandler, Nothing, pValue1)
    End Function

    ''' <summary>
    ''' Same branching as FuncThenFuncWithValue, without a value. In addition, a message box is
    ''' shown for a failed or do-nothing pPrevResult when no fail handler is given.
    ''' </summary>
    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenFuncWithMsgBox(pPrevResult As SuccessFailResult,
                                               pSuccessHandler As Func(Of SuccessFailResult),
                                               pFailHandler As Func(Of SuccessFailResult)) As SuccessFailResult

        If pPrevResult.mResult = EMSuccessFail.SuccessResult Then
            If pSuccessHandler Is Nothing Then Return pPrevResult
            Dim _Result As SuccessFailResult = pSuccessHandler.Invoke()
            If _Result.mResult = EMSuccessFail.SuccessResult Then
                Return _Result
            End If
            If pFailHandler IsNot Nothing Then
                Return pFailHandler.Invoke()
            End If
            Return _Result
        Else
            If pPrevResult.mResult <> EMSuccessFail.SuccessResult Then
                If pFailHandler IsNot Nothing Then
                    Return pFailHandler.Invoke
                Else
                    ' mMsgShowed is set on pPrevResult itself, so when the same failed result is
                    ' threaded through several of these calls, its mInfo is shown only once.
                    ' MsgBox blocks until the dialog is closed. A failure produced by
                    ' pSuccessHandler is returned without any message.
                    If pPrevResult.mMsgShowed = False Then
                        MsgBox(pPrevResult.mInfo, MsgBoxStyle.OkOnly, "")
                        pPrevResult.mMsgShowed = True
                    End If

                End If
            End If
            Return pPrevResult
        End If
    End Function
    '以下是先验函数， 不推荐使用，分行写程序更易读
    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenFuncWithValueAndMsgBox(Of T1)(pPrevResult As SuccessFailResult, pSuccessHandler As Func(Of T1, SuccessFailResult), pFailHandler As Func(Of SuccessFailResult), pValue1 As T1) As SuccessFailResult

        ' Value-passing copy of FuncThenFuncWithMsgBox: pValue1 goes to pSuccessHandler, and the
        ' same show-once message box covers a failed prior result when there is no fail handler.
        If pPrevResult.mResult = EMSuccessFail.SuccessResult Then
            If pSuccessHandler Is Nothing Then Return pPrevResult
            Dim _Result As SuccessFailResult = pSuccessHandler.Invoke(pValue1)
            If _Result.mResult = EMSuccessFail.SuccessResult Then
                Return _Result
            End If
            If pFailHandler IsNot Nothing Then
                Return pFailHandler.Invoke()
            End If
            Return _Result
        Else
            If pPrevResult.mResult <> EMSuccessFail.SuccessResult Then
                If pFailHandler IsNot Nothing Then
                    Return pFailHandler.Invoke()
                Else
                    If pPrevResult.mMsgShowed = False Then
                        MsgBox(pPrevResult.mInfo, MsgBoxStyle.OkOnly, "")
                        pPrevResult.mMsgShowed = True
                    End If

                End If
            End If
            Return pPrevResult
        End If
    End Function

    ''' <summary>
    ''' Shorthand with no fail action. The call resolves to the Action, Action overload because
    ''' pSuccessHandler is a plain Action.
    ''' </summary>
    Public Shared Function FuncThenAct(pPrevResult As SuccessFailResult,
                                               pSuccessHandler As Action) As SuccessFailResult

        Return FuncThenAct(pPrevResult, pSuccessHandler, Nothing)
    End Function
    ''' <summary>
    ''' Resolves to the Action(Of SuccessFailResult) pair overload, so on success the handler is
    ''' given pPrevResult.
    ''' </summary>
    Public Shared Function FuncThenAct(pPrevResult As SuccessFailResult,
                                               pSuccessHandler As Action(Of SuccessFailResult)) As SuccessFailResult

        Return FuncThenAct(pPrevResult, pSuccessHandler, Nothing)
    End Function

    '返回Prev Result
    Public Shared Function FuncThenAct(pPrevResult As SuccessFailResult,
                                               pSuccessHandler As Action,
                                               pFailHandler As Action) As SuccessFailResult

#Disable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
        ' Forwarded to the base implementation under the same suppressed conversion warning as
        ' FuncThenFunc.
        Return SuccessFailResult(Of Integer).FuncThenAct(pPrevResult, pSuccessHandler, pFailHandler)
#Enable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
    End Function


    '返回Prev Result
    '2.1.18
    Public Shared Function FuncThenAct(pPrevResult As SuccessFailResult,
                                               pSuccessHandler As Action(Of SuccessFailResult),
                                               pFailHandler As Action(Of SuccessFailResult)) As SuccessFailResult

        ' Each action is given pPrevResult, and pPrevResult is returned whatever the actions do,
        ' so any change they make to it is seen by the caller. DoNothingResult takes the fail
        ' branch here.
        If pPrevResult.mResult = EMSuccessFail.SuccessResult Then
            If pSuccessHandler IsNot Nothing Then
                pSuccessHandler.Invoke(pPrevResult)
            End If
        ElseIf pPrevResult.mResult <> EMSuccessFail.SuccessResult Then
            If pFailHandler IsNot Nothing Then
                pFailHandler.Invoke(pPrevResult)
            End If
        End If
        Return pPrevResult
    End Function
    ''' <summary>
    ''' 以下是先验函数， 不推荐使用，分行写程序更易读 返回Prev Result
    ''' </summary>
    ''' <typeparam name="T1"></typeparam>
    ''' <param name="pPrevResult"></param>
    ''' <param name="pSuccessHandler"></param>
    ''' <param name="pFailHandler"></param>
    ''' <param name="pValue1"></param>
    ''' <returns></returns>
    <Obsolete("Use doFunList* instead")>
    Public Shared Function FuncThenActWithValue(Of T1)(pPrevResult As SuccessFailResult,
                                               pSuccessHandler As Action(Of T1),
                                               pFailHandler As Action, pValue1 As T1) As SuccessFailResult

#Disable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
        ' Forwarded unchanged to the base FuncThenActWithValue. By signature, the success action
        ' takes a T1 and the fail action takes nothing.
        Return SuccessFailResult(Of Integer).FuncThenActWithValue(Of T1)(pPrevResult, pSuccessHandler, pFailHandler, pValue1)
#Enable Warning BC42016 ' 转换 从 "Mana.ShareModule.SuccessFailResult" 到 "Mana.ShareModule.SuccessFailResult(Of Integer)"。
    End Function

#End Region


    ''' <summary>
    ''' Alias of mSuccess. Both names return the same shared instance.
    ''' </summary>
    Public Shared ReadOnly Property mSuccessResult As SuccessFailResult
        Get
            Return mSuccess
        End Get
    End Property

    ''' <summary>
    ''' Hands out one shared success instance instead of allocating one per call. Because the
    ''' instance is mutable, the getter checks it first: if a holder gave it info text or another
    ''' state, a new empty success result replaces it, and the altered object stays with whoever
    ''' kept it. Only mInfo and mResult are checked, so changes to other members, such as mStatus or
    ''' mException, carry over to later callers.
    ''' </summary>
    Public Shared ReadOnly Property mSuccess As SuccessFailResult
        Get
            If String.IsNullOrEmpty(_SuccessResult.mInfo) = False OrElse _SuccessResult.mResult <> EMSuccessFail.SuccessResult Then
                _SuccessResult = New SuccessFailResult(EMSuccessFail.SuccessResult, String.Empty)
            End If
            Return _SuccessResult
        End Get
    End Property

    Public Shared ReadOnly Property mFailResult As SuccessFailResult
        Get
            Return mFail
        End Get
    End Property

    ''' <summary>
    ''' Same rebuild-on-change rule as mSuccess, applied to the shared fail instance.
    ''' createFail(Exception) and createFailResult(Exception) return this instance when given
    ''' Nothing.
    ''' </summary>
    Public Shared ReadOnly Property mFail As SuccessFailResult
        Get
            If String.IsNullOrEmpty(_FailResult.mInfo) = False OrElse _FailResult.mResult <> EMSuccessFail.FailResult Then
                _FailResult = New SuccessFailResult(EMSuccessFail.FailResult, String.Empty)
            End If
            Return _FailResult
        End Get
    End Property

    Public Shared ReadOnly Property mDoNothingResult As SuccessFailResult
        Get
            Return mDoNothing
        End Get
    End Property

    ''' <summary>
    ''' Shared do-nothing instance with the same rebuild rule. The doFuncList methods return it or
    ''' seed their runs from it, so handlers that edit their argument can trigger a rebuild here.
    ''' </summary>
    Public Shared ReadOnly Property mDoNothing As SuccessFailResult
        Get
            If String.IsNullOrEmpty(_DoNothingResult.mInfo) = False OrElse _DoNothingResult.mResult <> EMSuccessFail.DoNothingResult Then
                _DoNothingResult = New SuccessFailResult(EMSuccessFail.DoNothingResult, String.Empty)
            End If
            Return _DoNothingResult
        End Get
    End Property

    ''' <summary>
    ''' Builds a new fail result carrying pInfo, the same as createFail(pInfo).
    ''' </summary>
    Public Shared Function nothingWRFailedWD(pInfo As String) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo)
    End Function




    ''' <summary>
    ''' Backing instances for the three shared-result properties. They are created when the type is
    ''' initialised and reassigned by those getters after a holder changes them.
    ''' </summary>
    Private Shared _SuccessResult As New SuccessFailResult(EMSuccessFail.SuccessResult, String.Empty)
    Private Shared _FailResult As New SuccessFailResult(EMSuccessFail.FailResult, String.Empty)
    Private Shared _DoNothingResult As New SuccessFailResult(EMSuccessFail.DoNothingResult, String.Empty)



#Region "=========Add==========="

    ''' <summary>
    ''' 用以在下一步处理后续流程的情况下返回
    ''' 下一步流程中，可以返回提示或失败
    ''' </summary>
    ''' <param name="pInfo"></param>
    ''' <returns></returns>
    ''' <remarks>暂时不允许与Success重叠</remarks>
    Public Shared Function createDoNothingResult(pInfo As String) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.DoNothingResult, pInfo)
    End Function
    ''' <summary>
    ''' These factories allocate a new instance on every call, unlike mDoNothing, so callers can set
    ''' info or status on the result without touching the shared object.
    ''' </summary>
    Public Shared Function createDoNothing() As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.DoNothingResult, String.Empty)
    End Function
    Public Shared Function createDoNothing(pInfo As String) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.DoNothingResult, pInfo)
    End Function


    '------------------------------------------------------------------------------------------------
    '  createDoNothingResult：
    '  Do Nothing并走下一步的时候的创建的SuccessFailResult
    '  调用方模块会根据其中的mStatus值判断是否进行对应值的流程
    '------------------------------------------------------------------------------------------------
    Public Shared Function createDoNothingResult(pNext As EMNextStep) As SuccessFailResult
        ' Builds a fresh do-nothing result with no info text, whose only extra data is the chosen
        ' next step in mStatus.
        Dim _Result As New SuccessFailResult(EMSuccessFail.DoNothingResult)
        _Result.mStatus = pNext
        Return _Result
    End Function

    '------------------------------------------------------------------------------------------------
    '失败
    '------------------------------------------------------------------------------------------------

    Public Shared Function createFailResult(pInfo As String) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo)
    End Function

    Public Shared Function createFail(pInfo As String) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo)
    End Function
    ''' <summary>
    ''' Attaches the error code through an object initializer after construction, giving a fail
    ''' result that callers can tell apart by mErrCode.
    ''' </summary>
    Public Shared Function createFail(pInfo As String, pErrCode As String) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo) With {.mErrCode = pErrCode}
    End Function

    ''' <summary>
    ''' Returns a do-nothing result typed as Object that carries the thread-start delegate in
    ''' mCallBack. Callers must cast it back to read the callback.
    ''' </summary>
    Public Shared Function createThreadResult(pCallBack As ParameterizedThreadStart) As Object
        Return New SuccessFailResult(EMSuccessFail.DoNothingResult) With {.mCallBack = pCallBack}
    End Function
    ''' <summary>
    ''' Uses the exception's Message as mInfo and keeps the exception in mException. For Nothing it
    ''' returns the shared fail instance, which carries no info text.
    ''' </summary>
    Public Shared Function createFailResult(pException As Exception) As SuccessFailResult
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pException.Message) With {.mException = pException}
        Else
            Return mFailResult
        End If
    End Function
    Public Shared Function createFail(pException As Exception) As SuccessFailResult
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pException.Message) With {.mException = pException}
        Else
            Return mFailResult
        End If
    End Function
    ''' <summary>
    ''' 有些结果类型会返回几个不同的失败结果，可以通过mErrCode来判定类型
    ''' </summary>
    ''' <param name="pException"></param>
    ''' <param name="pErrCode"></param>
    ''' <returns></returns>
    Public Shared Function createFail(pException As Exception, pErrCode As String) As SuccessFailResult
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pException.Message) With {.mException = pException, .mErrCode = pErrCode}
        Else
            ' With no exception, this builds a new fail result holding only the error code rather
            ' than using the shared fail instance. mErrCode is not among the members the mFail
            ' getter checks, so setting it on the shared object would carry over to every later
            ' caller.
            Return New SuccessFailResult(EMSuccessFail.FailResult) With {.mErrCode = pErrCode}
        End If
    End Function


    Public Shared Function createFailResult(pInfo As String, pException As Exception) As SuccessFailResult
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo) With {.mException = pException}
        Else
            ' Falls back to createFail(pInfo), so the caller's text is kept even when there is no
            ' exception.
            Return createFail(pInfo)
        End If
    End Function
    Public Shared Function createFail(pInfo As String, pException As Exception) As SuccessFailResult
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo) With {.mException = pException}
        Else
            Return createFail(pInfo)
        End If
    End Function
    Public Shared Function createFail(pInfo As String, pException As Exception, pErrCode As String) As SuccessFailResult
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo) With {.mException = pException, .mErrCode = pErrCode}
        Else
            Return createFail(pInfo, pErrCode)
        End If
    End Function

    ''' <summary>
    ''' 根据Exception创建一个FailResult, 若Exception不为Nothing，会自动报Exception的Message字符串拼接到Ex p Info和当中
    ''' </summary>
    ''' <param name="pInfo"></param>
    ''' <param name="pException"></param>
    ''' <returns></returns>
    Public Shared Function createFailResultAutoConcat(pInfo As String, pException As Exception) As SuccessFailResult
        ' Joins pInfo and the exception message with a colon: pInfo "Save failed" and message
        ' "Disk full" give mInfo "Save failed:Disk full". Without an exception, mInfo is pInfo
        ' alone and no colon is added.
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo + ":" + pException.Message) With {.mException = pException}
        Else
            Return createFail(pInfo)
        End If
    End Function

    ''' <summary>
    ''' Same behaviour as createFailResultAutoConcat, under a different name.
    ''' </summary>
    Public Shared Function createExceptionFail(pInfo As String, pException As Exception) As SuccessFailResult
        If pException IsNot Nothing Then
            Return New SuccessFailResult(EMSuccessFail.FailResult, pInfo + ":" + pException.Message) With {.mException = pException}
        Else
            Return createFail(pInfo)
        End If
    End Function

    '------------------------------------------------------------------------------------------------
    '  createSuccessResult：
    '  修改形参pNext的默认值为EMNextStep.Continue
    '  若Function需要继续，则本身必须调用一次 createSuccessResult(EMNextStep.Continue) 
    '------------------------------------------------------------------------------------------------

    Public Shared Function createSuccessResult(pInfo As String) As SuccessFailResult
        ' Both info-only success factories allocate a new instance and leave mStatus unset, so a
        ' caller that needs a next step must use an overload that takes EMNextStep.
        Return New SuccessFailResult(EMSuccessFail.SuccessResult, pInfo)
    End Function

    Public Shared Function createSuccess(pInfo As String) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.SuccessResult, pInfo)
    End Function
    Public Shared Function createSuccessResult(pInfo As String, pNext As EMNextStep) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.SuccessResult, pInfo) With {.mStatus = pNext}
    End Function

    Public Shared Function createSuccess(pInfo As String, pNext As EMNextStep) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.SuccessResult, pInfo) With {.mStatus = pNext}
    End Function


    Public Shared Function createSuccessResult(pNext As EMNextStep) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.SuccessResult) With {.mStatus = pNext}
    End Function


    ''' <summary>
    ''' Accepts any state, SuccessResult included, and performs no check. It simply builds a new
    ''' result from pResult and pInfo.
    ''' </summary>
    Public Shared Function createNotOKResult(pResult As EMSuccessFail, pInfo As String) As SuccessFailResult

        Return New SuccessFailResult(pResult, pInfo)

    End Function
    Public Shared Function createSuccess(pNext As EMNextStep) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.SuccessResult) With {.mStatus = pNext}
    End Function
    ''' <summary>
    ''' Stores the Integer in mValue on a new success result that has no info text.
    ''' </summary>
    Public Shared Function createSuccess(pValue As Integer) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.SuccessResult) With {.mValue = pValue}
    End Function
    ''' <summary>
    ''' Builds a fail result that carries only the next step in mStatus and has no info text.
    ''' </summary>
    Public Shared Function createFail(pNext As EMNextStep) As SuccessFailResult
        Return New SuccessFailResult(EMSuccessFail.FailResult) With {.mStatus = pNext}
    End Function
    ''' <summary>
    ''' Shadows hides every base overload with this name from callers that use this type. Each
    ''' element is converted to SuccessFailResult(Of Integer), which always succeeds because this
    ''' class derives from it, and the base picks a result. TryCast turns that result back into this
    ''' type, and mDoNothing is used when the base returns Nothing or an object that is only of the
    ''' base type. pResultArray must not be Nothing, because Cast is called on it.
    ''' </summary>
    Public Shared Shadows Function filtrateFailResult(pResultArray As IList(Of SuccessFailResult)) As SuccessFailResult

        Return If(TryCast(SuccessFailResult(Of Integer).filtrateFailResult(pResultArray.Cast(Of SuccessFailResult(Of Integer)).ToArray), SuccessFailResult), mDoNothing)


    End Function

    Public Shared Shadows Function filtrateFailResult(ParamArray pResultArray() As SuccessFailResult) As SuccessFailResult
        ' The array is passed to the base as it is, and the same TryCast fallback to mDoNothing
        ' applies.
        Return If(TryCast(SuccessFailResult(Of Integer).filtrateFailResult(pResultArray), SuccessFailResult), mDoNothing)
    End Function
    '------------------------------------------------------------------------------------------------
    '  filtrateFailOrSuccessResult:
    '  过滤掉所有Fail和Success结果 返回Nothing结果
    '------------------------------------------------------------------------------------------------
    Public Shared Function filtrateFailOrSuccessResult(ParamArray pResultArray() As SuccessFailResult) As SuccessFailResult
        ' The base decides which result is picked; a base answer that is Nothing or not of this
        ' type becomes the shared do-nothing result.
        Return If(TryCast(SuccessFailResult(Of Integer).filtrateFailOrSuccessResult(pResultArray), SuccessFailResult), mDoNothing)


    End Function

    Public Shared Function filtrateFailOrNothingResult(ParamArray pResultArray() As SuccessFailResult) As SuccessFailResult
        Return If(TryCast(SuccessFailResult(Of Integer).filtrateFailOrNothingResult(pResultArray), SuccessFailResult), mDoNothing)

    End Function
    Public Shared Shadows Function filtrateSuccessResult(ParamArray pResultArray() As SuccessFailResult) As SuccessFailResult

        Return If(TryCast(SuccessFailResult(Of Integer).filtrateSuccessResult(pResultArray), SuccessFailResult), mDoNothing)

    End Function
    ''' <summary>
    ''' Re-exposes the base member with this class as the declared return type, so callers holding a
    ''' SuccessFailResult need no cast, while the result itself comes from the base implementation.
    ''' The fail-side twin below follows the same pattern.
    ''' </summary>
    Public Shadows Function collectSubItemListAnySuccess() As SuccessFailResult
        Return MyBase.collectSubItemListAnySuccess()
    End Function
    Public Shadows Function collectSubItemListAnyFail() As SuccessFailResult
        Return MyBase.collectSubItemListAnyFail()
    End Function
#End Region


End Class
