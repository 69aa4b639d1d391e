/*
 * Defines two handle-result classes that convert into each other. HandleResult<TValue> carries a
 * typed value with an int status. The non-generic HandleResult uses int for its value slot and
 * EMNextStep for its status, and it can also convert to OKCancelResult. Each class keeps shared
 * OK, Fail and Cancel instances in static fields, exposed through getters that rebuild an instance
 * once its info or result has been changed. Both classes map EMHandleResult to EMSuccessFail the
 * same way: handleOK and handleEnd to success, handleFail and handleCancel to failure, and
 * anything else to resultDoNothing.
 */
using System;
using Mana.Contracts.Share;
using Mana.ShareModule;
using Newtonsoft.Json;

namespace Mana.ShareModuleV201
{
    [Serializable()]
    [JsonObject(MemberSerialization.OptIn)]
    public class HandleResult<TValue>
        : InfoResultBase<EMHandleResult, int, TValue>
    {
        /// <summary>
        /// There is one OK, one Fail and one Cancel instance for each closed type TValue, because
        /// static fields of a generic class are not shared across type arguments.
        /// </summary>
        private static HandleResult<TValue> _OKResult = new HandleResult<TValue>(EMHandleResult.handleOK);
        
        private static HandleResult<TValue> _FailResult = new HandleResult<TValue>(EMHandleResult.handleFail);
        private static HandleResult<TValue> _CancelResult = new HandleResult<TValue>(EMHandleResult.handleCancel);


        public HandleResult()
        {
        }

        public HandleResult(EMHandleResult pResult)
            : base(pResult)
        {
        }

        public HandleResult(EMHandleResult pResult, TValue pValue)
            : base(pResult, pValue)
        {
        }

        /// <summary>
        /// Hides the base getSelf with a narrower return type; because the method is not virtual,
        /// which version runs depends on the compile-time type of the reference.
        /// </summary>
        public new HandleResult<TValue> getSelf()
        {
            return this;
        }

        /// <summary>
        /// Keeps only mResult and mInfo; the value, status, exception and extend data are dropped.
        /// </summary>
        public HandleResult toHandleResult()
        {
            return new HandleResult(mResult, mInfo);
        }

        /// <summary>
        /// Drops mValue; only the mapped result and mInfo reach the SuccessFailResult.
        /// </summary>
        public SuccessFailResult toSuccessFailResult()
        {
            SuccessFailResult retResult = new SuccessFailResult();
            switch (mResult)
            {
                case EMHandleResult.handleEnd:
                case EMHandleResult.handleOK:
                    retResult.mResult = EMSuccessFail.resultSuccess;
                    break;
                case EMHandleResult.handleFail:
                case EMHandleResult.handleCancel:
                    retResult.mResult = EMSuccessFail.resultFail;
                    break;
                default:
                    retResult.mResult = EMSuccessFail.resultDoNothing;
                    break;
            }

            retResult.mInfo = mInfo;
            return retResult;
        }

        /// <summary>
        /// A shared instance is reissued when its mInfo is not empty or its mResult changed.
        /// Changes to the value or status persist across callers.
        /// </summary>
        public static HandleResult<TValue> mOKResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_OKResult.mInfo) || _OKResult.mResult != EMHandleResult.handleOK)
                {
                    _OKResult = new HandleResult<TValue>(EMHandleResult.handleOK);
                }

                return _OKResult;
            }
        }

        public static HandleResult<TValue> mFailResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_FailResult.mInfo) || _FailResult.mResult != EMHandleResult.handleFail)
                {
                    _FailResult = new HandleResult<TValue>(EMHandleResult.handleFail);
                }

                return _FailResult;
            }
        }


        public static HandleResult<TValue> mCancelResult
        {
            get
            {
                // The Cancel getter follows the same rule: a fresh handleCancel instance replaces
                // the shared one once mInfo is non-empty or mResult differs.
                if (!string.IsNullOrEmpty(_CancelResult.mInfo) || _CancelResult.mResult != EMHandleResult.handleCancel)
                {
                    _CancelResult = new HandleResult<TValue>(EMHandleResult.handleCancel);
                }

                return _CancelResult;
            }
        }

        /// <summary>
        /// pResult is stored as given with pValue, and mInfo stays unset; unlike the non-generic
        /// factory, this one takes a value rather than an info text.
        /// </summary>
        public static HandleResult<TValue> createNotOKResult(EMHandleResult pResult, TValue pValue)
        {
            return new HandleResult<TValue>(pResult, pValue);
        }

        public static HandleResult<TValue> createOKResult(TValue pValue)
        {
            return new HandleResult<TValue>(EMHandleResult.handleOK, pValue);
        }
    }



    /// <summary>
    /// This is the type produced by HandleResult&lt;TValue&gt;.toHandleResult.
    /// </summary>
    [Serializable()]
    [JsonObject(MemberSerialization.OptIn)]
    public class HandleResult
        : InfoResultBase<EMHandleResult, EMNextStep, int>
    {
        /// <summary>
        /// These shared defaults are handed out by mOKResult, mFailResult and mCancelResult; anyone
        /// holding an older instance keeps it even after a getter replaces it.
        /// </summary>
        private static HandleResult _OKResult = new HandleResult(EMHandleResult.handleOK);

        private static HandleResult _FailResult = new HandleResult(EMHandleResult.handleFail);
        private static HandleResult _CancelResult = new HandleResult(EMHandleResult.handleCancel);

        public HandleResult()
        {
        }

        public HandleResult(EMHandleResult pResult)
            : base(pResult)
        {
        }

        public HandleResult(EMHandleResult pResult, string pInfo)
            : base(pResult, pInfo)
        {
        }

        public new HandleResult getSelf()
        {
            return this;
        }

        /// <summary>
        /// Copies mResult and mInfo into a new generic result; mValue there is default(TValue), and
        /// the status is not carried over.
        /// </summary>
        public HandleResult<TValue> toHandleResult<TValue>()
        {
            return new HandleResult<TValue>(mResult) {mInfo=mInfo};
        }

        public SuccessFailResult toSuccessFailResult()
        {
            SuccessFailResult retResult = new SuccessFailResult();
            switch (mResult)
            {
                case EMHandleResult.handleEnd:
                case EMHandleResult.handleOK:
                    retResult.mResult = EMSuccessFail.resultSuccess;
                    break;
                case EMHandleResult.handleFail:
                case EMHandleResult.handleCancel:
                    retResult.mResult = EMSuccessFail.resultFail;
                    break;
                default:
                    retResult.mResult = EMSuccessFail.resultDoNothing;
                    break;
            }

            retResult.mInfo = mInfo;
            return retResult;
        }

        /// <summary>
        /// Uses the same cases as toSuccessFailResult but on the OK/Cancel scale: handleOK and
        /// handleEnd become resultOK, handleFail and handleCancel become resultCancel, and any
        /// other value becomes resultLater. Only mInfo is copied.
        /// </summary>
        public OKCancelResult toOKCancelResult()
        {
            OKCancelResult retResult = new OKCancelResult();
            switch (mResult)
            {
                case EMHandleResult.handleEnd:
                case EMHandleResult.handleOK:
                    retResult.mResult = EMOKCancel.resultOK;
                    break;
                case EMHandleResult.handleFail:
                case EMHandleResult.handleCancel:
                    retResult.mResult = EMOKCancel.resultCancel;
                    break;
                default:
                    retResult.mResult = EMOKCancel.resultLater;
                    break;
            }

            retResult.mInfo = mInfo;
            return retResult;
        }

        /// <summary>
        /// The shared instance is replaced if someone put info on it or changed its mResult.
        /// Other changes stay shared.
        /// </summary>
        public static HandleResult mOKResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_OKResult.mInfo) || _OKResult.mResult != EMHandleResult.handleOK)
                {
                    _OKResult = new HandleResult(EMHandleResult.handleOK);
                }

                return _OKResult;
            }
        }

        public static HandleResult mFailResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_FailResult.mInfo) || _FailResult.mResult != EMHandleResult.handleFail)
                {
                    _FailResult = new HandleResult(EMHandleResult.handleFail);
                }

                return _FailResult;
            }
        }


        public static HandleResult mCancelResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_CancelResult.mInfo) || _CancelResult.mResult != EMHandleResult.handleCancel)
                {
                    _CancelResult = new HandleResult(EMHandleResult.handleCancel);
                }

                return _CancelResult;
            }
        }

        /// <summary>
        /// pResult and pInfo are stored as given; the result code is not restricted.
        /// </summary>
        public static HandleResult createNotOKResult(EMHandleResult pResult, string pInfo)
        {
            return new HandleResult(pResult, pInfo);
        }

    }
}
