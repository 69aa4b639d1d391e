Imports Mana.Contracts.Share
Imports Mana.ShareModule
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Creating results, the chains, the legacy chains, the filters and the sub-item merges.
''' </summary>
Public Class ChainTests
    ''' <summary>
    ''' Records the name of each handler in the order it runs, and each test compares it with the
    ''' expected order to prove which handlers ran and which were skipped. xUnit builds a new
    ''' ChainTests instance for each test, so the list starts empty every time.
    ''' </summary>
    Private ReadOnly mCalls As New List(Of String)

    ''' <summary>
    ''' The returned delegate logs pName and then hands back the very pResult instance it was given,
    ''' so Assert.Same can tell which handler's result a chain returned.
    ''' </summary>
    Private Function handler(ByVal pName As String, ByVal pResult As SuccessFailResult) As Func(Of SuccessFailResult)
        Return Function()
                   mCalls.Add(pName)
                   Return pResult
               End Function
    End Function

    ''' <summary>
    ''' Typed twin of handler, for chains over SuccessFailResult(Of String); it logs into the same
    ''' list.
    ''' </summary>
    Private Function typedHandler(ByVal pName As String, ByVal pResult As SuccessFailResult(Of String)) As Func(Of SuccessFailResult(Of String))
        Return Function()
                   mCalls.Add(pName)
                   Return pResult
               End Function
    End Function

    <Fact>
    Sub createsCarryOutcomeInfoCodeAndException()
        Dim lException As New InvalidOperationException("boom")
        Assert.True(SuccessFailResult.createSuccess("ok").isSuccess)
        Dim lFail As SuccessFailResult = SuccessFailResult.createFail("bad", "E1")
        Assert.True(lFail.isFail())
        Assert.Equal("E1", lFail.mErrCode)
        ' Assert.Same shows the exception object itself is kept on the result.
        Assert.Same(lException, SuccessFailResult.createFail(lException).mException)
        Assert.Equal("boom", SuccessFailResult(Of String).createFail(lException).mInfo)
        ' The caller text and the exception message are joined with a colon, so "Save" and "boom"
        ' give "Save:boom". With no exception, only the caller text "Save" remains.
        Assert.Equal("Save:boom", SuccessFailResult.createFailResultAutoConcat("Save", lException).mInfo)
        Assert.Equal("Save:boom", SuccessFailResult(Of String).createFail("Save", lException).mInfo)
        Assert.Equal("Save", SuccessFailResult(Of String).createFailResultAutoConcat("Save", Nothing).mInfo)
        Assert.Equal(EMSuccessFail.resultDoNothing, SuccessFailResult.createDoNothing().mResult)
        Dim lNothing As SuccessFailResult(Of String) = SuccessFailResult(Of String).createDoNothing("v", "i")
        Assert.Equal("v", lNothing.mValue)
        ' A do-nothing result counts as neither success nor fail, so a check on only one of them
        ' does not classify it.
        Assert.False(lNothing.isSuccess OrElse lNothing.isFail())
        ' The action is stored in mCallBack rather than run. mCalls holds a single "run" only
        ' after the explicit Invoke, and the result itself stays do-nothing.
        Dim lThread As SuccessFailResult = SuccessFailResult.createThreadResult(Sub(p) mCalls.Add("run"))
        lThread.mCallBack.Invoke(Nothing)
        Assert.Equal(EMSuccessFail.resultDoNothing, lThread.mResult)
        Assert.Equal({"run"}, mCalls)
    End Sub

    ''' <summary>
    ''' Shared results follow the same cache rule as YesNoResult. A caller who changes the info or
    ''' the outcome causes the next read to build a fresh instance with empty info and the original
    ''' outcome. This is checked for Success (info changed), the typed Fail (outcome changed) and
    ''' DoNothing.
    ''' </summary>
    <Fact>
    Sub sharedResultsAreRenewedOnceChanged()
        Dim lSuccess As SuccessFailResult = SuccessFailResult.mSuccess
        ' mSuccessResult and mSuccess return the same instance while it is unchanged.
        Assert.Same(lSuccess, SuccessFailResult.mSuccessResult)
        lSuccess.mInfo = "changed"
        Assert.NotSame(lSuccess, SuccessFailResult.mSuccess)
        Assert.True(String.IsNullOrEmpty(SuccessFailResult.mSuccess.mInfo))
        Dim lFail As SuccessFailResult(Of String) = SuccessFailResult(Of String).mFail
        lFail.setSuccess()
        Assert.NotSame(lFail, SuccessFailResult(Of String).mFail)
        Assert.True(SuccessFailResult(Of String).mFail.isFail())
        Dim lNothing As SuccessFailResult = SuccessFailResult.mDoNothing
        lNothing.setFail()
        Assert.Equal(EMSuccessFail.resultDoNothing, SuccessFailResult.mDoNothing.mResult)
    End Sub

    <Fact>
    Sub settersChangeOutcomeOrStepAndKeepInfoWhenGivenNone()
        Dim lResult As New SuccessFailResult(Of Integer)(EMSuccessFail.resultSuccess, "keep")
        ' setFail with no argument changes only the outcome and keeps "keep"; setNothing("n")
        ' replaces the info.
        lResult.setFail()
        Assert.True(lResult.isFail())
        Assert.Equal("keep", lResult.mInfo)
        lResult.setNothing("n")
        Assert.Equal(EMSuccessFail.resultDoNothing, lResult.mResult)
        Assert.Equal("n", lResult.mInfo)
        ' The status setters move mStatus, an EMNextStep kept apart from mResult. The outcome is
        ' not asserted across them and is only checked again after setSuccess.
        lResult.setStatusRetry()
        Assert.Equal(EMNextStep.nextRetry, lResult.mStatus)
        lResult.setStatusEnd("e")
        Assert.Equal(EMNextStep.nextEnd, lResult.mStatus)
        lResult.setStatusContinue()
        Assert.Equal(EMNextStep.nextContinue, lResult.mStatus)
        lResult.setSuccess("s")
        Assert.True(lResult.isSuccess)
        Assert.Equal("s", lResult.mInfo)
    End Sub

    <Fact>
    Sub basicChainStopsAtTheFirstResultThatIsNotSuccess()
        Dim lNothing As SuccessFailResult = SuccessFailResult.createDoNothing("b")
        ' Trace: the start is Success and a succeeds, then b returns do-nothing. The plain chain
        ' stops there and returns b's instance, so c never runs and mCalls is a, b.
        Dim lResult As SuccessFailResult = SuccessFailResult.doFuncListBasic(SuccessFailResult.mSuccess,
            handler("a", SuccessFailResult.createSuccess("a")), handler("b", lNothing), handler("c", SuccessFailResult.mSuccess))
        Assert.Same(lNothing, lResult)
        Assert.Equal({"a", "b"}, mCalls)
    End Sub

    <Fact>
    Sub typedBasicChainStopsOnlyAtFail()
        Dim lFail As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("c")
        ' Unlike the plain chain, the typed basic chain continues past b's do-nothing and stops at
        ' c's fail, so d never runs.
        Dim lResult As SuccessFailResult(Of String) = SuccessFailResult(Of String).doFuncListBasic(SuccessFailResult(Of String).mSuccess,
            typedHandler("a", SuccessFailResult(Of String).createSuccess("a")), typedHandler("b", SuccessFailResult(Of String).createDoNothing("b")),
            typedHandler("c", lFail), typedHandler("d", SuccessFailResult(Of String).mSuccess))
        Assert.Same(lFail, lResult)
        Assert.Equal({"a", "b", "c"}, mCalls)
    End Sub

    <Fact>
    Sub chainDoesNotStartAfterFailOrNothing()
        Dim lFail As SuccessFailResult = SuccessFailResult.createFail("f")
        ' A chain whose start is a fail returns that start unchanged, and a Nothing start yields a
        ' do-nothing result. No handler is invoked in any of the three calls, so mCalls stays
        ' empty.
        Assert.Same(lFail, SuccessFailResult.doFuncListBasic(lFail, handler("a", SuccessFailResult.mSuccess)))
        Assert.Equal(EMSuccessFail.resultDoNothing, SuccessFailResult.doFuncListBasic(Nothing, handler("a", SuccessFailResult.mSuccess)).mResult)
        Assert.Equal(EMSuccessFail.resultDoNothing, SuccessFailResult(Of String).doFuncListBasic(Nothing, typedHandler("a", SuccessFailResult(Of String).mSuccess)).mResult)
        Assert.Empty(mCalls)
    End Sub

    <Fact>
    Sub valueChainHandsTheValueToEachHandler()
        ' The value 7 is passed to every handler, so the log reads a7, b7. Handler b fails, and
        ' its info "b" comes back as the chain result.
        Dim lResult As SuccessFailResult = SuccessFailResult.doFuncListWithValue(Of Integer)(SuccessFailResult.mSuccess, 7,
            Function(v)
                mCalls.Add("a" & v)
                Return SuccessFailResult.mSuccess
            End Function,
            Function(v)
                mCalls.Add("b" & v)
                Return SuccessFailResult.createFail("b")
            End Function)
        Assert.Equal("b", lResult.mInfo)
        Assert.Equal({"a7", "b7"}, mCalls)
    End Sub

    <Fact>
    Sub failAndSuccessHandlersGetTheChainResult()
        Dim lFail As SuccessFailResult = SuccessFailResult.createFail("f")
        Dim lSeen As SuccessFailResult = Nothing
        ' The fail handler receives the exact failing instance from handler a.
        SuccessFailResult.doFuncListWithFailHandler(SuccessFailResult.mSuccess, Sub(r) lSeen = r, handler("a", lFail))
        Assert.Same(lFail, lSeen)
        lSeen = Nothing
        ' Here the start is already a fail, and the fail handler gets that start result. The value
        ' function logs nothing, so it adds no entry either way.
        SuccessFailResult.doFuncListWithFailHandler(Of Integer)(lFail, 1, Sub(r) lSeen = r, Function(v) SuccessFailResult.mSuccess)
        Assert.Same(lFail, lSeen)
        Dim lSuccess As SuccessFailResult = SuccessFailResult.createSuccess("s")
        ' On success the first delegate receives a's result. The second delegate, which would log
        ' "fail", is not called, as the final mCalls shows.
        SuccessFailResult.doFuncListWithSuccessFailHandler(SuccessFailResult.mSuccess, Sub(r) lSeen = r, Sub(r) mCalls.Add("fail"), handler("a", lSuccess))
        Assert.Same(lSuccess, lSeen)
        Dim lTypedFail As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("t")
        Dim lTypedSeen As SuccessFailResult(Of String) = Nothing
        SuccessFailResult(Of String).doFuncListWithFailHandler(SuccessFailResult(Of String).mSuccess, Sub(r) lTypedSeen = r, typedHandler("t", lTypedFail))
        Assert.Same(lTypedFail, lTypedSeen)
        ' The expected log is a from the first chain, a from the success/fail chain and t from the
        ' typed chain; the value chain adds nothing.
        Assert.Equal({"a", "a", "t"}, mCalls)
    End Sub

    <Fact>
    Sub whenNotFailedRunsPastNothingWhenSuccessStopsThere()
        Dim lNothing As SuccessFailResult = SuccessFailResult.createDoNothing("n")
        Dim lSuccess As SuccessFailResult = SuccessFailResult.createSuccess("s")
        Dim lSeen As SuccessFailResult = Nothing
        ' WhenNotFailed continues past n's do-nothing to s, and the first delegate receives the
        ' final success.
        Assert.Same(lSuccess, SuccessFailResult.doFuncListWhenNotFailed(Sub(r) lSeen = r, Nothing, handler("n", lNothing), handler("s", lSuccess)))
        Assert.Same(lSuccess, lSeen)
        ' WhenSuccess stops at n's do-nothing without running s, and that stopping result goes to
        ' the second delegate.
        Assert.Same(lNothing, SuccessFailResult.doFuncListWhenSuccess(Nothing, Sub(r) lSeen = r, handler("n", lNothing), handler("s", lSuccess)))
        Assert.Same(lNothing, lSeen)
        Dim lFail As SuccessFailResult = SuccessFailResult.createFail("f")
        ' A fail stops WhenNotFailed at once and goes to the second delegate. s is not run, which
        ' gives the log n, s, n, f.
        Assert.Same(lFail, SuccessFailResult.doFuncListWhenNotFailed(Nothing, Sub(r) lSeen = r, handler("f", lFail), handler("s", lSuccess)))
        Assert.Same(lFail, lSeen)
        Assert.Equal({"n", "s", "n", "f"}, mCalls)
    End Sub

    <Fact>
    Sub resultChainsHandEachHandlerThePreviousResult()
        Dim lFirst As SuccessFailResult = SuccessFailResult.createSuccess("first")
        Dim lSeen As New List(Of SuccessFailResult)
        ' lRecord stores the input it receives and always returns a new success with info "next",
        ' so lSeen shows what each position in a chain was given.
        Dim lRecord As Func(Of SuccessFailResult, SuccessFailResult) =
            Function(r)
                lSeen.Add(r)
                Return SuccessFailResult.createSuccess("next")
            End Function
        ' The Nothing between the two handlers is skipped. The first lRecord receives lFirst
        ' itself, and the second still runs and receives the first one's "next" result.
        SuccessFailResult.doFuncListBasic(lFirst, lRecord, Nothing, lRecord)
        Assert.Same(lFirst, lSeen(0))
        Assert.Equal("next", lSeen(1).mInfo)
        lSeen.Clear()
        ' The simple form takes no start argument; its first handler gets a do-nothing result.
        SuccessFailResult.doFuncListSimpleWhenNotFailed(lRecord, lRecord)
        Assert.Equal(EMSuccessFail.resultDoNothing, lSeen(0).mResult)
        Assert.Equal("next", lSeen(1).mInfo)
        lSeen.Clear()
        ' With both delegate arguments Nothing, WhenSuccess still calls the first handler with a
        ' do-nothing input. That handler returns success, so the second runs too and two inputs
        ' are recorded. By contrast, the basic chain given a Nothing start calls no handler at
        ' all.
        SuccessFailResult.doFuncListWhenSuccess(Nothing, Nothing, lRecord, lRecord)
        Assert.Equal(EMSuccessFail.resultDoNothing, lSeen(0).mResult)
        Assert.Equal(2, lSeen.Count)
    End Sub

    <Fact>
    Sub simpleChainsDifferOnNothing()
        Dim lNothing As SuccessFailResult = SuccessFailResult.createDoNothing("n")
        Dim lSuccess As SuccessFailResult = SuccessFailResult.createSuccess("s")
        ' Trace: n returns do-nothing. WhenNotFailed goes on to s and returns lSuccess, while
        ' WhenSuccess stops at n and returns lNothing.
        Assert.Same(lSuccess, SuccessFailResult.doFuncListSimpleWhenNotFailed(handler("n", lNothing), handler("s", lSuccess)))
        Assert.Same(lNothing, SuccessFailResult.doFuncListSimpleWhenSuccess(handler("n", lNothing), handler("s", lSuccess)))
        Dim lTypedNothing As SuccessFailResult(Of String) = SuccessFailResult(Of String).createDoNothing("n")
        Assert.Same(lTypedNothing, SuccessFailResult(Of String).doFuncListSimpleWhenSuccess(typedHandler("n", lTypedNothing), typedHandler("s", SuccessFailResult(Of String).mSuccess)))
        Dim lTypedFail As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("f")
        ' The typed WhenNotFailed passes n, stops at f and never calls s.
        Assert.Same(lTypedFail, SuccessFailResult(Of String).doFuncListSimpleWhenNotFailed(typedHandler("n", lTypedNothing), typedHandler("f", lTypedFail), typedHandler("s", SuccessFailResult(Of String).mSuccess)))
        ' An array holding only a Nothing handler runs nothing and returns a do-nothing result.
        Assert.Equal(EMSuccessFail.resultDoNothing, SuccessFailResult.doFuncListSimpleWhenSuccess(New Func(Of SuccessFailResult)() {Nothing}).mResult)
        Assert.Equal({"n", "s", "n", "n", "n", "f"}, mCalls)
    End Sub

#Disable Warning BC40000, BC40008
    <Fact>
    Sub legacyFuncThenFuncTakesTheHandlerForTheOutcome()
        Dim lOnSuccess As SuccessFailResult = SuccessFailResult.createSuccess("s")
        Dim lOnFail As SuccessFailResult = SuccessFailResult.createFail("f")
        Dim lFail As SuccessFailResult = SuccessFailResult.createFail("prev")
        ' FuncThenFunc picks a handler by the previous result: Success runs the first handler and
        ' Fail runs the second. The chosen handler's instance is returned.
        Assert.Same(lOnSuccess, SuccessFailResult.FuncThenFunc(SuccessFailResult.mSuccess, handler("s", lOnSuccess), handler("f", lOnFail)))
        Assert.Same(lOnFail, SuccessFailResult.FuncThenFunc(lFail, handler("s", lOnSuccess), handler("f", lOnFail)))
        Assert.Same(lOnSuccess, SuccessFailResult.FuncThenFunc(SuccessFailResult.mSuccess, handler("s", lOnSuccess)))
        ' Without a fail handler, a failed previous result is returned unchanged and the success
        ' handler is skipped.
        Assert.Same(lFail, SuccessFailResult.FuncThenFunc(lFail, handler("s", lOnSuccess)))
        Dim lTypedNothing As SuccessFailResult(Of String) = SuccessFailResult(Of String).createDoNothing("n")
        ' A do-nothing previous result runs neither handler and is returned as it is.
        ' FuncThenSuccessFunc behaves the same way.
        Assert.Same(lTypedNothing, SuccessFailResult(Of String).FuncThenFunc(lTypedNothing, typedHandler("s", SuccessFailResult(Of String).mSuccess), typedHandler("f", SuccessFailResult(Of String).mFail)))
        Assert.Same(lTypedNothing, SuccessFailResult(Of String).FuncThenSuccessFunc(lTypedNothing, typedHandler("s", SuccessFailResult(Of String).mSuccess)))
        Assert.Equal({"s", "f", "s"}, mCalls)
    End Sub

    <Fact>
    Sub legacyValueFormsHandTheValueAndRouteFailures()
        Dim lOnFail As SuccessFailResult = SuccessFailResult.createFail("handled")
        Dim lFailing As Func(Of Integer, SuccessFailResult) =
            Function(v)
                mCalls.Add("s" & v)
                Return SuccessFailResult.createFail("s")
            End Function
        ' Trace: the start is Success, so lFailing runs with 3 and fails. That routes to handler
        ' f, whose lOnFail is returned.
        Assert.Same(lOnFail, SuccessFailResult.FuncThenFuncWithValue(Of Integer)(SuccessFailResult.mSuccess, lFailing, handler("f", lOnFail), 3))
        Dim lSeen As SuccessFailResult = Nothing
        ' The second form hands the failing result itself, with info "s", to the fail function.
        SuccessFailResult.FuncThenFuncWithValue2(Of Integer)(SuccessFailResult.mSuccess, lFailing,
            Function(r)
                lSeen = r
                Return r
            End Function, 4)
        Assert.Equal("s", lSeen.mInfo)
        Dim lNothing As SuccessFailResult = SuccessFailResult.createDoNothing("n")
        ' A do-nothing start skips lFailing, since no "s5" is logged, and goes straight to the
        ' fail handler.
        Assert.Same(lOnFail, SuccessFailResult.FuncThenFuncWithValue(Of Integer)(lNothing, lFailing, handler("f", lOnFail), 5))
        ' With no fail handler, the do-nothing start comes back unchanged.
        Assert.Same(lNothing, SuccessFailResult.FuncThenFuncWithValue(Of Integer)(lNothing, lFailing, 6))
        ' The typed form passes 1 to the function, whose success carries the value "v1".
        Assert.Equal("v1", SuccessFailResult(Of String).FuncThenFunc(Of Integer)(SuccessFailResult(Of String).mSuccess,
            Function(v) SuccessFailResult(Of String).createSuccess("v" & v), 1).mValue)
        Assert.Equal({"s3", "f", "s4", "f"}, mCalls)
    End Sub

    <Fact>
    Sub legacyActsReturnThePreviousResult()
        Dim lFail As SuccessFailResult = SuccessFailResult.createFail("f")
        ' An act's chain returns the previous result, not anything from the act, so the same
        ' cached mSuccess comes back after "s" is logged. Assert.Same holds because mSuccess is
        ' unchanged between the two reads.
        Assert.Same(SuccessFailResult.mSuccess, SuccessFailResult.FuncThenAct(SuccessFailResult.mSuccess, Sub() mCalls.Add("s")))
        Dim lSeen As SuccessFailResult = Nothing
        ' On a failed previous result only the second act runs, and it receives lFail. The success
        ' act adds no "s".
        Assert.Same(lFail, SuccessFailResult.FuncThenAct(lFail, Sub(r) mCalls.Add("s"), Sub(r) lSeen = r))
        Assert.Same(lFail, lSeen)
        Assert.Same(lFail, SuccessFailResult.FuncThenActWithValue(Of Integer)(lFail, Sub(v) mCalls.Add("v" & v), Sub() mCalls.Add("f"), 2))
        ' A Nothing fail act is accepted when the start succeeds, and the value 3 reaches the act
        ' as "v3".
        SuccessFailResult.FuncThenActWithValue(Of Integer)(SuccessFailResult.mSuccess, Sub(v) mCalls.Add("v" & v), Nothing, 3)
        Dim lTypedNothing As SuccessFailResult(Of String) = SuccessFailResult(Of String).createDoNothing("n")
        ' A typed do-nothing start runs neither act, so the final log is s, f, v3.
        SuccessFailResult(Of String).FuncThenAct(lTypedNothing, Sub() mCalls.Add("s"), Sub() mCalls.Add("f"))
        Assert.Equal({"s", "f", "v3"}, mCalls)
    End Sub

    <Fact>
    Sub msgBoxFormsUseTheHandlersAndShowAFailOnce()
        Dim lOnSuccess As SuccessFailResult = SuccessFailResult.createSuccess("s")
        Dim lOnFail As SuccessFailResult = SuccessFailResult.createFail("f")
        ' The routing matches FuncThenFunc: a success start runs s, and a failed start runs f.
        Assert.Same(lOnSuccess, SuccessFailResult.FuncThenFuncWithMsgBox(SuccessFailResult.mSuccess, handler("s", lOnSuccess), handler("f", lOnFail)))
        Assert.Same(lOnFail, SuccessFailResult.FuncThenFuncWithMsgBox(SuccessFailResult.createFail("prev"), handler("s", lOnSuccess), handler("f", lOnFail)))
        Dim lShown As SuccessFailResult = SuccessFailResult.createFail("shown")
        lShown.mMsgShowed = True
        ' When mMsgShowed is already True the result is returned at once. The success handler is
        ' not called, and Nothing handlers are accepted.
        Assert.Same(lShown, SuccessFailResult.FuncThenFuncWithMsgBox(lShown, handler("s", lOnSuccess), Nothing))
        Assert.Same(lShown, SuccessFailResult.FuncThenFuncWithValueAndMsgBox(Of Integer)(lShown, Nothing, Nothing, 1))
        ' The value function fails with lOnFail and logs nothing, which routes to the fail
        ' handler. That handler's lOnSuccess is what comes back, and it adds the second "f" to the
        ' log.
        Assert.Same(lOnSuccess, SuccessFailResult.FuncThenFuncWithValueAndMsgBox(Of Integer)(SuccessFailResult.mSuccess, Function(v) lOnFail, handler("f", lOnSuccess), 1))
        Dim lTypedShown As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("shown")
        lTypedShown.mMsgShowed = True
        Assert.Same(lTypedShown, SuccessFailResult(Of String).FuncThenFuncWithMsgBox(lTypedShown, Nothing, Nothing))
        Assert.Same(lTypedShown, SuccessFailResult(Of String).FuncThenFuncWithValueAndMsgBox(Of Integer)(lTypedShown, Nothing, Nothing, 1))
        Assert.Equal({"s", "f", "f"}, mCalls)
    End Sub
#Enable Warning BC40000, BC40008

    <Fact>
    Sub filtersPickByRank()
        Dim lNothing As SuccessFailResult(Of String) = SuccessFailResult(Of String).createDoNothing("n")
        Dim lSuccess As SuccessFailResult(Of String) = SuccessFailResult(Of String).createSuccess("s")
        Dim lFailA As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("a")
        Dim lFailB As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("b")
        ' With no success present, filtrateSuccessResult returns the first fail, a, ahead of the
        ' leading do-nothing and the later fail b.
        Assert.Same(lFailA, SuccessFailResult(Of String).filtrateSuccessResult(lNothing, lFailA, lFailB))
        Assert.Same(lSuccess, SuccessFailResult(Of String).filtrateSuccessResult(New List(Of SuccessFailResult(Of String)) From {lFailA, lSuccess}))
        ' filtrateFailResult returns the fail even when it comes last. With no fail it prefers the
        ' success over the do-nothing, and with only a do-nothing it returns that.
        Assert.Same(lFailB, SuccessFailResult(Of String).filtrateFailResult(lNothing, lSuccess, lFailB))
        Assert.Same(lSuccess, SuccessFailResult(Of String).filtrateFailResult(lNothing, lSuccess))
        Assert.Same(lNothing, SuccessFailResult(Of String).filtrateFailResult(lNothing))
        ' filtrateFailOrSuccessResult returns the first item that is either success or fail. Here
        ' the success ahead of failA wins and the do-nothing is skipped.
        Assert.Same(lSuccess, SuccessFailResult(Of String).filtrateFailOrSuccessResult(lNothing, lSuccess, lFailA))
        ' filtrateFailOrNothingResult likewise returns the first item that is a fail or a
        ' do-nothing, skipping the success. A list of successes only returns a success.
        Assert.Same(lNothing, SuccessFailResult(Of String).filtrateFailOrNothingResult(lSuccess, lNothing, lFailA))
        Assert.Same(lSuccess, SuccessFailResult(Of String).filtrateFailOrNothingResult(lSuccess, lSuccess))
        ' Called with no arguments, the filters return a do-nothing result rather than Nothing.
        Assert.Equal(EMSuccessFail.resultDoNothing, SuccessFailResult(Of String).filtrateSuccessResult().mResult)
        Dim lPlainFail As SuccessFailResult = SuccessFailResult.createFail("p")
        Dim lPlainSuccess As SuccessFailResult = SuccessFailResult.createSuccess("p")
        Assert.Same(lPlainFail, SuccessFailResult.filtrateFailResult(New List(Of SuccessFailResult) From {lPlainSuccess, lPlainFail}))
        Assert.Same(lPlainSuccess, SuccessFailResult.filtrateSuccessResult(lPlainFail, lPlainSuccess))
        Assert.Same(lPlainFail, SuccessFailResult.filtrateFailOrSuccessResult(SuccessFailResult.createDoNothing("n"), lPlainFail))
        Assert.Same(lPlainFail, SuccessFailResult.filtrateFailOrNothingResult(lPlainSuccess, lPlainFail))
        Assert.Equal(EMSuccessFail.resultDoNothing, SuccessFailResult.filtrateFailResult().mResult)
    End Sub

    ''' <summary>
    ''' Starts from a default result and appends the items in the order given; the merge assertions
    ''' depend on that order.
    ''' </summary>
    Private Shared Function withSubItems(ParamArray pItems() As SuccessFailResult) As SuccessFailResult
        Dim lResult As New SuccessFailResult()
        lResult.mSubItems.AddRange(pItems)
        Return lResult
    End Function

    <Fact>
    Sub subItemMergesGatherInfoAndRankOutcomes()
        ' Any success wins, so the merged result succeeds with c's info. mSubListInfo holds every
        ' item's info in order, each followed by a newline, including the last.
        Dim lAnySuccess As SuccessFailResult = withSubItems(SuccessFailResult.createDoNothing("a"), SuccessFailResult.createFail("b"), SuccessFailResult.createSuccess("c")).collectSubItemListAnySuccess()
        Assert.True(lAnySuccess.isSuccess)
        Assert.Equal("c", lAnySuccess.mInfo)
        Assert.Equal("a" & Environment.NewLine & "b" & Environment.NewLine & "c" & Environment.NewLine, lAnySuccess.mSubListInfo)
        ' One fail among successes makes the merge fail with that fail's info, b.
        Dim lAnyFail As SuccessFailResult = withSubItems(SuccessFailResult.createSuccess("a"), SuccessFailResult.createFail("b"), SuccessFailResult.createSuccess("c")).collectSubItemListAnyFail()
        Assert.True(lAnyFail.isFail())
        Assert.Equal("b", lAnyFail.mInfo)
        ' With no fail present, the info comes from b rather than from the do-nothing a. An empty
        ' list merges to success.
        Assert.Equal("b", withSubItems(SuccessFailResult.createDoNothing("a"), SuccessFailResult.createSuccess("b")).collectSubItemListAnyFail().mInfo)
        Assert.True(withSubItems().collectSubItemListAnyFail().isSuccess)
        ' The fail c outranks the earlier do-nothing b, so the merge fails with info "c".
        Dim lAnyFailOrNothing As SuccessFailResult(Of Integer) = withSubItems(SuccessFailResult.createSuccess("a"), SuccessFailResult.createDoNothing("b"), SuccessFailResult.createFail("c")).collectSubItemListAnyFailOrDoNothing()
        Assert.True(lAnyFailOrNothing.isFail())
        Assert.Equal("c", lAnyFailOrNothing.mInfo)
        ' With only successes, the merged info is the second item's, "b".
        Assert.Equal("b", withSubItems(SuccessFailResult.createSuccess("a"), SuccessFailResult.createSuccess("b")).collectSubItemListAnyFailOrDoNothing().mInfo)
    End Sub
End Class
