/*
 * Models one step of a process as a continue-or-end result code, using EMProcessResult as an alias
 * for EMEndContinue. Each result pairs that code with an EMSuccessFail status and optional info.
 * Three shared defaults (continue/success, end/success and end/do-nothing) sit behind getters that
 * rebuild them once they have been changed. Factories create results that end or continue with a
 * given status, info or exception. The converters pass the status and info on to
 * SuccessFailResult. The class is marked Obsolete.
 */
using System;
using Mana.Contracts.Share;
using Mana.ShareModule;
using EMProcessResult = Mana.Contracts.Share.EMEndContinue;
using Newtonsoft.Json;

namespace Mana.ShareModuleV201
{
    [Obsolete("此类由SucceeFailResult的mStatus字段类型EMNextStep来代替")]
    [Serializable()]
    [JsonObject(MemberSerialization.OptIn)]
    public class ProcessResult
        :NextStepResult<int>
    {
        /// <summary>
        /// Shared defaults. The getters below replace one when its mInfo has been set or its
        /// mResult or mStatus changed.
        /// </summary>
        private static ProcessResult _ContinueResult = new ProcessResult(EMProcessResult.resultContinue, EMSuccessFail.resultSuccess);
        private static ProcessResult _EndResult = new ProcessResult(EMProcessResult.resultEnd, EMSuccessFail.resultSuccess);
        private static ProcessResult _EndDoNothingResult = new ProcessResult(EMProcessResult.resultEnd, EMSuccessFail.resultDoNothing);

        public ProcessResult()
        {
        }

        /// <summary>
        /// Chains to the parameterless constructor first and then sets mResult; the other
        /// constructors build on this one, adding info, status or range values.
        /// </summary>
        public ProcessResult(EMProcessResult pResult)
            : this()
        {
            mResult = pResult;
        }

        public ProcessResult(EMProcessResult pResult, EMSuccessFail pStatus)
            : this(pResult)
        {
            mStatus = pStatus;
        }

        public ProcessResult(EMProcessResult pResult, string pInfo)
            : this(pResult)
        {
            mInfo = pInfo;
        }

        public ProcessResult(EMProcessResult pResult, EMSuccessFail pStatus, string pInfo)
            : this(pResult, pInfo)
        {
            mStatus = pStatus;
        }

        /// <summary>
        /// mStep is set to pMin, so a new result starts at the low end; pMax and pMin are stored as
        /// given.
        /// </summary>
        public ProcessResult(EMProcessResult pResult, string pInfo, int pMax, int pMin)
            : this(pResult, pInfo)
        {
            mMax = pMax;
            mMin = pMin;
            mStep = pMin;
        }

        public new ProcessResult getSelf()
        {
            return this;
        }

        public static ProcessResult mContinueResult
        {
            get
            {
                // Example: setting mContinueResult.mStatus to resultFail makes the next read
                // return a new continue/success instance.
                if (!string.IsNullOrEmpty(_ContinueResult.mInfo) || _ContinueResult.mResult != EMProcessResult.resultContinue || _ContinueResult.mStatus != EMSuccessFail.resultSuccess)
                {
                    _ContinueResult = new ProcessResult(EMProcessResult.resultContinue, EMSuccessFail.resultSuccess);
                }

                return _ContinueResult;
            }
        }

        public static ProcessResult mEndResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_EndResult.mInfo) || _EndResult.mResult != EMProcessResult.resultEnd || _EndResult.mStatus != EMSuccessFail.resultSuccess)
                {
                    _EndResult = new ProcessResult(EMProcessResult.resultEnd, EMSuccessFail.resultSuccess);
                }

                return _EndResult;
            }
        }

        public static ProcessResult mEndDoNothingResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_EndDoNothingResult.mInfo) || _EndDoNothingResult.mResult != EMProcessResult.resultEnd || _EndDoNothingResult.mStatus != EMSuccessFail.resultDoNothing)
                {
                    _EndDoNothingResult = new ProcessResult(EMProcessResult.resultEnd, EMSuccessFail.resultDoNothing);
                }

                return _EndDoNothingResult;
            }
        }

        /// <summary>
        /// Each end factory sets resultEnd with the caller's status; none of them uses the shared
        /// instances, so the result can be changed freely.
        /// </summary>
        public static ProcessResult createEndResult(EMSuccessFail pStatus)
        {
            return new ProcessResult(EMProcessResult.resultEnd, pStatus);
        }
        public static ProcessResult createEndResult(EMSuccessFail pStatus, string pInfo)
        {
            return new ProcessResult(EMProcessResult.resultEnd, pStatus, pInfo);
        }
        public static ProcessResult createEndResult(EMSuccessFail pStatus, Exception pException)
        {
            // Reads pException.Message up front, so a null exception throws
            // NullReferenceException; otherwise the message becomes mInfo and the exception itself
            // is kept in mException.
            return new ProcessResult(EMProcessResult.resultEnd, pStatus, pException.Message) { mException = pException };
        }

        public static ProcessResult createContinueResult(string pInfo)
        {
            return new ProcessResult(EMProcessResult.resultContinue, pInfo);
        }

        public static ProcessResult createContinueResult(EMSuccessFail pStatus, string pInfo)
        {
            // Sets status and info through an initializer after the one-argument constructor,
            // which gives the same outcome as the three-argument constructor with resultContinue.
            return new ProcessResult(EMProcessResult.resultContinue) { mStatus = pStatus, mInfo = pInfo };
        }

        public SuccessFailResult toSuccessFailResult()
        {
            // Passes mStatus and mInfo to the SuccessFailResult constructor; mResult, the
            // continue/end code, is not passed on.
            return new SuccessFailResult(mStatus, mInfo);
        }

        /// <summary>
        /// Works like toSuccessFailResult but also hands over pValue, since ProcessResult's own
        /// value slot is int and unrelated to TValue.
        /// </summary>
        public SuccessFailResult<TValue> toSuccessFailResult<TValue>(TValue pValue)
        {
            return new SuccessFailResult<TValue>(mStatus, mInfo, pValue);
        }
    }
}
