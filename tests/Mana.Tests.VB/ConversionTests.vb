Imports Mana.Contracts.Share
Imports Mana.ShareModule
Imports Xunit

''' <summary>
''' Conversions between the result kinds, YesNoResult, NextStepResult and OKCancelResult.
''' </summary>
Public Class ConversionTests
    ''' <summary>
    ''' Pins the mapping from SuccessFailResult to the other kinds: do-nothing becomes Unknown,
    ''' Later and handleCancel; fail becomes No, Cancel and handleFail; success becomes Yes, OK and
    ''' handleOK.
    ''' </summary>
    <Fact>
    Sub successFailConvertsToTheOtherKinds()
        ' The do-nothing outcome is the neutral case, so it maps to the middle member of each
        ' other kind rather than to a negative one.
        Dim lNothing As SuccessFailResult(Of String) = SuccessFailResult(Of String).createDoNothing("v", "n")
        Assert.Equal(EMYesNo.resultUnknown, lNothing.toYesNoResult().mResult)
        Assert.Equal(EMOKCancel.resultLater, lNothing.toOKCancelResult().mResult)
        Assert.Equal(EMHandleResult.handleCancel, lNothing.toHandleResult().mResult)
        ' The second argument, "E", is the error code; the later checks show it carried into both
        ' the OKCancelResult and the NextStepResult built from this failure.
        Dim lFail As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("f", "E")
        Assert.Equal(EMYesNo.resultNo, lFail.toYesNoResultWithValue().mResult)
        Dim lCancel As OKCancelResult(Of String) = lFail.toOKCancelResultWithValue()
        Assert.Equal(EMOKCancel.resultCancel, lCancel.mResult)
        Assert.Equal("E", lCancel.mErrCode)
        Assert.Equal(EMHandleResult.handleFail, lFail.toHandleResult().mResult)
        ' The WithValue conversion copies both the value "v" and the EMNextStep status nextRetry
        ' into the YesNoResult, not only the outcome.
        Dim lSuccess As SuccessFailResult(Of String) = SuccessFailResult(Of String).createSuccess("v", EMNextStep.nextRetry)
        Dim lYes As YesNoResult(Of String) = lSuccess.toYesNoResultWithValue()
        Assert.Equal(EMYesNo.resultYes, lYes.mResult)
        Assert.Equal("v", lYes.mValue)
        Assert.Equal(EMNextStep.nextRetry, lYes.mStatus)
        Assert.Equal(EMOKCancel.resultOK, lSuccess.toOKCancelResult().mResult)
        Assert.Equal(EMHandleResult.handleOK, lSuccess.toHandleResult().mResult)
#Disable Warning BC40008
        Dim lEnd As NextStepResult = lFail.toNextStepEndResult()
        Assert.Equal(EMEndContinue.resultEnd, lEnd.mResult)
        Assert.Equal(EMSuccessFail.resultFail, lEnd.mStatus)
        Assert.Equal("E", lEnd.mErrCode)
        Assert.Equal(EMEndContinue.resultContinue, lSuccess.toNextStepContinueResult().mResult)
        ' The Process...Value conversions build a typed NextStepResult, so "v" survives; the end
        ' and continue variants differ only in mResult.
        Dim lEndValue As NextStepResult(Of String) = lSuccess.toProcessEndValueResult()
        Assert.Equal(EMEndContinue.resultEnd, lEndValue.mResult)
        Assert.Equal("v", lEndValue.mValue)
        Assert.Equal(EMEndContinue.resultContinue, lSuccess.toProcessContinueValueResult().mResult)
#Enable Warning BC40008
    End Sub

    <Fact>
    Sub otherKindsConvertBackToSuccessFail()
        ' Going back, Unknown becomes do-nothing, No becomes a failure and Yes a success that
        ' keeps its value; createYes("i", "v") shows the second argument is the value.
        Assert.Equal(EMSuccessFail.resultDoNothing, YesNoResult.createUnknown("u").toSuccessFailResult().mResult)
        Assert.True(YesNoResult.createNo("n", "E").toSuccessFailResult().isFail())
        Dim lFromYes As SuccessFailResult(Of String) = YesNoResult(Of String).createYes("i", "v").toSuccessFailResult()
        Assert.True(lFromYes.isSuccess)
        Assert.Equal("v", lFromYes.mValue)
        ' YesNoResult maps to EMHandleResult by the same table as SuccessFailResult: No to
        ' handleFail, Unknown to handleCancel, Yes to handleOK.
        Assert.Equal(EMHandleResult.handleFail, YesNoResult.createNo("n").toHandleResult().mResult)
        Assert.Equal(EMHandleResult.handleCancel, YesNoResult.createUnknown("u").toHandleResult(Of String)().mResult)
        Assert.Equal(EMHandleResult.handleOK, YesNoResult.createYes("y").toHandleResult().mResult)
        ' Later, the neutral OKCancel outcome, turns into do-nothing and into Unknown, while
        ' Cancel becomes a failure and OK becomes Yes.
        Assert.Equal(EMSuccessFail.resultDoNothing, OKCancelResult.createLater("l").toSuccessFailResult().mResult)
        Assert.Equal(EMYesNo.resultUnknown, OKCancelResult.createLater("l").toYesNoResult().mResult)
        Assert.True(OKCancelResult.createCancel("c").toSuccessFailResult().isFail())
        Assert.Equal(EMYesNo.resultYes, OKCancelResult.createOK("o").toYesNoResult().mResult)
        ' toOKCancelResult on a typed result gives the plain OKCancelResult, dropping the value
        ' but keeping resultOK.
        Dim lOK As OKCancelResult = OKCancelResult(Of String).createOK("v").toOKCancelResult()
        Assert.Equal(EMOKCancel.resultOK, lOK.mResult)
        Assert.Equal(EMYesNo.resultNo, YesNoResult(Of String).createNo("n").toYesNoResult().mResult)
#Disable Warning BC40008
        ' Converting a NextStepResult to SuccessFailResult reads mStatus, not mResult: an end
        ' result with status resultFail comes back as a failure, and "x" lands in mInfo.
        Dim lFromEnd As SuccessFailResult = NextStepResult.createEndResult(EMSuccessFail.resultFail, "x").toSuccessFailResult()
        Assert.True(lFromEnd.isFail())
        Assert.Equal("x", lFromEnd.mInfo)
        ' A plain continue result has no value, so the typed conversion takes "v" as its argument,
        ' while the typed NextStepResult(Of Integer) brings its own 5.
        Assert.Equal("v", NextStepResult.createContinueResult("c").toSuccessFailResult(Of String)("v").mValue)
        Assert.Equal(5, NextStepResult(Of Integer).createContinueResult(EMSuccessFail.resultSuccess, 5).toSuccessFailResult().mValue)
        ' toProcessResult drops the type parameter and keeps mResult and mInfo.
        Dim lProcess As NextStepResult = NextStepResult(Of Integer).createEndResult(EMSuccessFail.resultFail, "i").toProcessResult()
        Assert.Equal(EMEndContinue.resultEnd, lProcess.mResult)
        Assert.Equal("i", lProcess.mInfo)
#Enable Warning BC40008
    End Sub

    ''' <summary>
    ''' Moving between the plain and typed forms, and changing the value type, must keep the outcome
    ''' and the data attached to a result.
    ''' </summary>
    <Fact>
    Sub castsAndValueChangesKeepTheOutcome()
        Dim lPlain As SuccessFailResult = SuccessFailResult.createFail("f", "E")
        ' The explicit cast to the typed form keeps the failure and the error code; the plain
        ' result holds no value, so mValue is Nothing.
        Dim lTyped As SuccessFailResult(Of String) = CType(lPlain, SuccessFailResult(Of String))
        Assert.True(lTyped.isFail())
        Assert.Equal("E", lTyped.mErrCode)
        Assert.Null(lTyped.mValue)
        Dim lBack As SuccessFailResult = SuccessFailResult(Of String).createSuccess("v")
        Assert.True(lBack.isSuccess)
        Dim lSource As SuccessFailResult(Of String) = SuccessFailResult(Of String).createSuccess("v", EMNextStep.nextEnd)
        ' The extend entry and custom data set here are what the value-changing conversion below
        ' must copy across.
        lSource.addExtend("k", 1)
        lSource.setCustomData("c")
        ' toSuccessFailResult(Of Integer)(5) swaps value and value type: 5 replaces "v", while
        ' status nextEnd, the "k" entry and the custom data "c" carry over.
        Dim lMoved As SuccessFailResult(Of Integer) = lSource.toSuccessFailResult(Of Integer)(5)
        Assert.Equal(5, lMoved.mValue)
        Assert.Equal(EMNextStep.nextEnd, lMoved.mStatus)
        Assert.Equal(1, lMoved.getExtend("k"))
        Assert.Equal("c", lMoved.getCustomData(Of String)())
        ' The interface form follows the same rule: with an argument it takes 6 as the value,
        ' without one it keeps resultSuccess.
        Dim lInterface As ISuccessFailResult(Of Integer) = lSource.toISuccessFailResult(Of Integer)(6)
        Assert.Equal(6, lInterface.mValue)
        Assert.True(lSource.toISuccessFailResult().mResult = EMSuccessFail.resultSuccess)
    End Sub

    <Fact>
    Sub yesNoCreatesAndRenewsSharedResults()
        Dim lException As New InvalidOperationException("boom")
        Dim lYes As YesNoResult(Of Integer) = YesNoResult(Of Integer).createYes("i", 3)
        Assert.Equal(EMYesNo.resultYes, lYes.mResult)
        Assert.Equal(3, lYes.mValue)
        Assert.Equal(4, YesNoResult(Of Integer).createNo(4).mValue)
        ' createExceptionNo joins its first argument and the exception message with a colon:
        ' "Save" and "boom" give "Save:boom".
        Assert.Equal("Save:boom", YesNoResult.createExceptionNo("Save", lException).mInfo)
        ' With Nothing for the exception, the error code "E" is still stored.
        Assert.Equal("E", YesNoResult.createNo(CType(Nothing, Exception), "E").mErrCode)
        Assert.Equal(EMYesNo.resultUnknown, YesNoResult(Of Integer).createUnknown("u").mResult)
        ' Setting mInfo on what mYes returns is done on an object distinct from mYesResult.
        Dim lShared As YesNoResult = YesNoResult.mYes
        lShared.mInfo = "changed"
        Assert.NotSame(lShared, YesNoResult.mYesResult)
        ' For the typed mNo, changing mResult to Yes on the returned object leaves mNoResult
        ' reporting No.
        Dim lSharedNo As YesNoResult(Of String) = YesNoResult(Of String).mNo
        lSharedNo.mResult = EMYesNo.resultYes
        Assert.Equal(EMYesNo.resultNo, YesNoResult(Of String).mNoResult.mResult)
        ' Unlike the pairs above, mUnknown and mUnknownResult give the very same object.
        Assert.Same(YesNoResult.mUnknown, YesNoResult.mUnknownResult)
    End Sub

    ''' <summary>
    ''' doFuncListSimple runs its functions in order, each given the result so far, and returns the
    ''' first result that is not Yes.
    ''' </summary>
    <Fact>
    Sub yesNoChainsStopAtTheFirstResultThatIsNotYes()
        ' lSeen records the argument each function receives, to show what is passed along the
        ' chain.
        Dim lSeen As New List(Of YesNoResult)
        Dim lNo As YesNoResult = YesNoResult.createNo("n")
        ' The second function answers No, so lNo is returned even though the third would answer
        ' Yes.
        Dim lResult As YesNoResult = YesNoResult.doFuncListSimple(
            Function(r As YesNoResult)
                lSeen.Add(r)
                Return YesNoResult.createYes("y")
            End Function,
            Function(r As YesNoResult)
                lSeen.Add(r)
                Return lNo
            End Function,
            Function(r As YesNoResult) YesNoResult.mYes)
        Assert.Same(lNo, lResult)
        ' The first function is handed an Unknown result, and the second is handed the first
        ' function's "y".
        Assert.Equal(EMYesNo.resultUnknown, lSeen(0).mResult)
        Assert.Equal("y", lSeen(1).mInfo)
        Assert.Same(lNo, YesNoResult.doFuncListSimple(Function() YesNoResult.mYes, Function() lNo))
        ' An array whose only entry is Nothing gives an Unknown result rather than an exception.
        Assert.Equal(EMYesNo.resultUnknown, YesNoResult.doFuncListSimple(New Func(Of YesNoResult)() {Nothing}).mResult)
        Dim lTypedNo As YesNoResult(Of Integer) = YesNoResult(Of Integer).createNo(1)
        Assert.Same(lTypedNo, YesNoResult(Of Integer).doFuncListSimple(Function() lTypedNo, Function() YesNoResult(Of Integer).mYes))
        ' filtrateNoResult returns the No among its arguments; with none, the result is Yes even
        ' though an Unknown is passed.
        Assert.Same(lNo, YesNoResult.filtrateNoResult(YesNoResult.mYes, YesNoResult.mUnknown, lNo))
        Assert.Equal(EMYesNo.resultYes, YesNoResult.filtrateNoResult(YesNoResult.mYes, YesNoResult.mUnknown).mResult)
    End Sub

#Disable Warning BC40008
    <Fact>
    Sub nextStepAndOKCancelCreateAndRenewSharedResults()
        Dim lException As New InvalidOperationException("boom")
        ' Given an exception, createEndResult takes its message "boom" as mInfo and keeps the same
        ' exception object.
        Dim lEnd As NextStepResult = NextStepResult.createEndResult(EMSuccessFail.resultFail, lException)
        Assert.Equal("boom", lEnd.mInfo)
        Assert.Same(lException, lEnd.mException)
        ' A retry result keeps resultRetry in mResult and the SuccessFail outcome separately in
        ' mStatus.
        Dim lRetry As NextStepResult = NextStepResult.createRetryResult(EMSuccessFail.resultFail, "r")
        Assert.Equal(EMEndContinue.resultRetry, lRetry.mResult)
        Assert.Equal(EMSuccessFail.resultFail, lRetry.mStatus)
        Assert.Equal(EMSuccessFail.resultDoNothing, NextStepResult.mEndDoNothingResult.mStatus)
        ' Changing mResult on what mEnd returns leaves mEndResult reporting resultEnd.
        Dim lSharedEnd As NextStepResult = NextStepResult.mEnd
        lSharedEnd.mResult = EMEndContinue.resultContinue
        Assert.Equal(EMEndContinue.resultEnd, NextStepResult.mEndResult.mResult)
        ' Assigning through mContinue, mRetryResult or the typed mEndResult does not stick:
        ' reading the member again still shows the original value, so each read yields an object
        ' of its own.
        NextStepResult.mContinue.mResult = EMEndContinue.resultEnd
        Assert.Equal(EMEndContinue.resultContinue, NextStepResult.mContinueResult.mResult)
        NextStepResult.mRetryResult.mStatus = EMSuccessFail.resultFail
        Assert.Equal(EMSuccessFail.resultSuccess, NextStepResult.mRetryResult.mStatus)
        NextStepResult(Of String).mEndResult.mStatus = EMSuccessFail.resultFail
        Assert.Equal(EMSuccessFail.resultSuccess, NextStepResult(Of String).mEndResult.mStatus)
        Dim lSharedContinue As NextStepResult(Of String) = NextStepResult(Of String).mContinue
        lSharedContinue.mInfo = "changed"
        Assert.NotSame(lSharedContinue, NextStepResult(Of String).mContinueResult)
        Assert.Equal("v", NextStepResult(Of String).createEndResult("v").mValue)
        ' createExceptionCancel uses the same colon join as createExceptionNo, giving "Save:boom".
        Assert.Equal("Save:boom", OKCancelResult.createExceptionCancel("Save", lException).mInfo)
        ' With a Nothing exception, createCancel returns the same object that mCancel gives.
        Assert.Same(OKCancelResult.mCancel, OKCancelResult.createCancel(CType(Nothing, Exception)))
        Assert.Equal(3, OKCancelResult(Of Integer).createOK(3).mValue)
        ' mOK, like mYes, returns an object distinct from mOKResult.
        Dim lSharedOK As OKCancelResult = OKCancelResult.mOK
        lSharedOK.mInfo = "changed"
        Assert.NotSame(lSharedOK, OKCancelResult.mOKResult)
        Assert.Equal(EMOKCancel.resultLater, OKCancelResult(Of Integer).mLater.mResult)
        Dim lLater As OKCancelResult(Of String) = OKCancelResult(Of String).createLater("l")
        Assert.Equal("l", lLater.mInfo)
    End Sub
#Enable Warning BC40008
End Class
