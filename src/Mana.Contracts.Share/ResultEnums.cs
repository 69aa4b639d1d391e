/*
 * Defines the outcome and next-step enums that the result interfaces use as their result and
 * status types. Each enum has a few base values plus aliases that share those values.
 */
using System;

namespace Mana.Contracts.Share
{
    public enum EMNextStep
    {
        nextEnd = 1,
        nextContinue = 2,
        nextRetry = 4,
        /// <summary>
        /// Each alias holds its target's value, so endAll equals nextEnd.
        /// </summary>
        endAll = nextEnd, continueNext = nextContinue, retryAgain = nextRetry,
    }

    [Serializable]
    public enum EMSuccessFail
    {
        resultFail = 4,
        resultSuccess = 8,
        resultDoNothing = 16,
        Success = resultSuccess, SuccessResult = resultSuccess, mSuccess = resultSuccess,
        Fail = resultFail, FailResult = resultFail, mFailed = resultFail,
        /// <summary>
        /// Unknown is resultDoNothing (16) under another name, not a separate state.
        /// </summary>
        DoNothing = resultDoNothing, DoNothingResult = resultDoNothing, mDoNothing = resultDoNothing, Unknown = resultDoNothing,
    };

    [Serializable]
    public enum EMOKCancel
    {
        resultLater = 2,
        resultOK = 8,
        resultCancel = 16,
        /// <summary>
        /// No member is zero, so default(EMOKCancel) matches no named value.
        /// </summary>
        OK = resultOK, mOK = resultOK, Cancel = resultCancel, mCancel = resultCancel, mLater = resultLater, none = resultLater,
    };

    [Serializable]
    public enum EMEndContinue
    {
        resultEnd = 1,
        resultContinue = 2,
        resultRetry = 4,
        /// <summary>
        /// Values 1, 2 and 4 match EMNextStep's, but converting between the two types needs a cast.
        /// </summary>
        mEnd = resultEnd, EndProcess = resultEnd, mContinue = resultContinue, continueNext = resultContinue, mRetry = resultRetry,
    }

    [Serializable]
    public enum EMYesNo
    {
        resultUnknown = 2,
        resultYes = 8,
        resultNo = 16,
        Yes = resultYes, isYes = resultYes, mYes = resultYes, No = resultNo, isNo = resultNo, mNo = resultNo,
        /// <summary>
        /// mError shares value 2 with resultUnknown, so the two cannot be told apart.
        /// </summary>
        Unknown = resultUnknown, doesNothing = resultUnknown, mError = resultUnknown,
    };
}
