/*
 * Tests the result types. It covers conversions between handle, success/fail and OK/cancel
 * results, and shared static results that are handed out again only while unchanged. It also
 * covers process results with step and progress, the base class's extend data, exception text and
 * info editing, and event args that carry a result.
 */
using System;
using Mana.Contracts.Share;
using Mana.ShareModule;
using Mana.ShareModuleV201;
using Xunit;

namespace Mana.ShareModuleV201.Tests
{
    /// <summary>
    /// The handle, process and event-argument results and their C# bases.
    /// </summary>
    public class ShareModuleV201Tests
    {
        [Fact]
        public void HandleResultsConvertToTheOtherKinds()
        {
            // OK becomes success and keeps the value, cancel becomes fail and keeps the info, and
            // an undefined 0 becomes do-nothing.
            var ok = HandleInfoResult<string>.createOKResult("v").toSuccessFailResultT();
            Assert.True(ok.isSuccess);
            Assert.Equal("v", ok.mValue);
            var cancel = HandleInfoResult<string>.createNotOKResult(EMHandleResult.handleCancel, "c").toSuccessFailResult();
            Assert.True(cancel.isFail());
            Assert.Equal("c", cancel.mInfo);
            Assert.Equal(EMSuccessFail.resultDoNothing, new HandleResult((EMHandleResult)0).toSuccessFailResult().mResult);
            // For OK/cancel, handleEnd maps to OK, handleFail to Cancel, and 0 to Later.
            Assert.Equal(EMOKCancel.resultOK, HandleResult.createNotOKResult(EMHandleResult.handleEnd, "e").toOKCancelResult().mResult);
            Assert.Equal(EMOKCancel.resultCancel, HandleResult.createNotOKResult(EMHandleResult.handleFail, "f").toOKCancelResult().mResult);
            Assert.Equal(EMOKCancel.resultLater, new HandleResult((EMHandleResult)0).toOKCancelResult().mResult);
            // toHandleResult drops the value type but keeps the outcome, and toHandleResult<int>
            // keeps the info.
            var plain = HandleResult<string>.createOKResult("v").toHandleResult();
            Assert.Equal(EMHandleResult.handleOK, plain.mResult);
            Assert.True(HandleResult<string>.createNotOKResult(EMHandleResult.handleFail, "v").toSuccessFailResult().isFail());
            Assert.Equal("f", HandleResult.createNotOKResult(EMHandleResult.handleFail, "f").toHandleResult<int>().mInfo);
        }

        [Fact]
        public void SharedHandleResultsAreRenewedOnceChanged()
        {
            // Each read of a shared result returns the same instance until that instance is
            // modified. After that the next read gives a fresh one.
            var ok = HandleResult.mOKResult;
            Assert.Same(ok, HandleResult.mOKResult);
            ok.mInfo = "changed";
            Assert.NotSame(ok, HandleResult.mOKResult);
            var fail = HandleInfoResult<int>.mFailResult;
            fail.mInfo = "changed";
            Assert.Equal(EMHandleResult.handleFail, HandleInfoResult<int>.mFailResult.mResult);
            Assert.NotSame(fail, HandleInfoResult<int>.mFailResult);
            var cancel = HandleResult<int>.mCancelResult;
            cancel.mInfo = "changed";
            // The renewed cancel result has empty info, so the edit made on the old instance did
            // not carry over.
            Assert.True(string.IsNullOrEmpty(HandleResult<int>.mCancelResult.mInfo));
            // Even a change to mResult on a shared instance is not seen by the next read.
            HandleResult.mOKResult.mResult = EMHandleResult.handleFail;
            Assert.Equal(EMHandleResult.handleOK, HandleResult.mOKResult.mResult);
        }

#pragma warning disable CS0618
        [Fact]
        public void ProcessResultsCarryStepOutcomeAndProgress()
        {
            // The end result carries the exception's message as its info. The fail argument
            // decides that it converts to a fail result.
            var end = ProcessResult.createEndResult(EMSuccessFail.resultFail, new InvalidOperationException("boom"));
            Assert.Equal(EMEndContinue.resultEnd, end.mResult);
            Assert.Equal("boom", end.mInfo);
            Assert.True(end.toSuccessFailResult().isFail());
            var next = ProcessResult.createContinueResult(EMSuccessFail.resultSuccess, "c");
            Assert.Equal(EMEndContinue.resultContinue, next.mResult);
            Assert.Equal("v", next.toSuccessFailResult("v").mValue);
            // Starting from step 4 with 10 as the third argument, addStep(20) leaves mStep at 10.
            var progress = new ProcessResult(EMEndContinue.resultContinue, "p", 10, 4);
            Assert.Equal(4, progress.mStep);
            progress.addStep(20);
            Assert.Equal(10, progress.mStep);
            var shared = ProcessResult.mEndDoNothingResult;
            Assert.Equal(EMSuccessFail.resultDoNothing, shared.mStatus);
            shared.mInfo = "changed";
            Assert.NotSame(shared, ProcessResult.mEndDoNothingResult);
            ProcessResult.mContinueResult.mResult = EMEndContinue.resultEnd;
            Assert.Equal(EMEndContinue.resultContinue, ProcessResult.mContinueResult.mResult);
            // Changing the status of the shared end result does not stick either: the next read
            // reports success again.
            ProcessResult.mEndResult.mStatus = EMSuccessFail.resultFail;
            Assert.Equal(EMSuccessFail.resultSuccess, ProcessResult.mEndResult.mStatus);
        }
#pragma warning restore CS0618

        [Fact]
        public void BaseClassesHoldExtendDataExceptionAndInfoText()
        {
            // getInfoWithException joins the info and the exception message with a colon.
            // getExtend returns the given default for a missing key, and adding a key a second
            // time throws ArgumentException.
            var result = new HandleInfoResult<int>(EMHandleResult.handleFail, "Load") { mException = new TimeoutException("timeout") };
            Assert.Equal("Load:timeout", result.getInfoWithException());
            Assert.Equal("d", result.getExtend("k", "d"));
            result.addExtend("k", 1);
            Assert.Equal(1, result.getExtend("k"));
            Assert.Throws<ArgumentException>(() => result.addExtend("k", 2));
            // Traced: "B", then "B\r\nC", then "A\r\nB\r\nC", then "A\r\nB\r\nC!", and finally
            // ">A\r\nB\r\nC!". The line breaks are always CRLF.
            result.setInfo(EMHandleResult.handleOK, "B");
            result.appendInfoLine("C");
            result.insertInfoLine("A");
            result.appendInfo("!");
            result.insertInfo(">");
            Assert.Equal(">A\r\nB\r\nC!", result.mInfo);
            // A result with no exception gives an empty string, not null.
            Assert.Equal(string.Empty, new HandleInfoResult<int>().getExceptionInfo());
        }

        public event EventHandler<SuccessFailResultEventArgs<int>> eDone;

        [Fact]
        public void EventArgsCarryTheResult()
        {
            SuccessFailResult<int> seen = null;
            // The handler keeps the result it receives, so the assertion can check that the same
            // object arrived. The non-generic args are built from the result alone.
            eDone += (sender, e) => seen = e.mSuccessFailResult;
            var result = SuccessFailResult<int>.createSuccess(5);
            eDone(this, new SuccessFailResultEventArgs<int>(this, result));
            Assert.Same(result, seen);
            var plain = SuccessFailResult.createFail("f");
            Assert.Same(plain, new SuccessFailResultEventArgs(plain).mSuccessFailResult);
        }
    }
}
