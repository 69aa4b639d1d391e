/*
 * Adds a handle-result layer on top of the base result classes. HandleStatusResult fixes the
 * result type to EMHandleResult and leaves status and value open. HandleInfoResult<T> also fixes
 * the status to int and gains info editing through InfoResultBase. HandleInfoResult<T> keeps one
 * shared OK instance and one shared Fail instance per closed type T, hands them out through static
 * getters that rebuild them once they have been changed, and offers factories for new instances.
 * Its two converters collapse the handle result into EMSuccessFail.
 */
using System;
using Mana.Contracts.Share;
using Mana.ShareModule;
using Newtonsoft.Json;

namespace Mana.ShareModuleV201
{
    [Serializable()]
    [JsonObject(MemberSerialization.OptIn)]
    public abstract class HandleStatusResult<TStatus, TValue>
        : FunctionResultBase<EMHandleResult, TStatus, TValue>
    {
        public HandleStatusResult()
        {

        }

        /// <summary>
        /// Runs the base parameterless constructor first and then sets mResult, so mStatus, mValue
        /// and mInfo keep their defaults.
        /// </summary>
        public HandleStatusResult(EMHandleResult pResult)
        {
            mResult = pResult;
        }

        public HandleStatusResult(EMHandleResult pResult, TValue pValue)
            : base(pResult, pValue)
        {

        }

        public HandleStatusResult(EMHandleResult pResult, string pInfo)
            : base(pResult, pInfo)
        {

        }

        public HandleStatusResult(EMHandleResult pResult, TStatus pStatus)
            : base(pResult, pStatus)
        {

        }
    }


    [Serializable()]
    [JsonObject(MemberSerialization.OptIn)]
    public class HandleInfoResult<T>
        : InfoResultBase<EMHandleResult, int, T>
    {
        /// <summary>
        /// Static fields of a generic class are separate for each type argument, so
        /// HandleInfoResult&lt;string&gt; and HandleInfoResult&lt;int&gt; each get their own pair.
        /// </summary>
        private static HandleInfoResult<T> _OKResult = new HandleInfoResult<T>(EMHandleResult.handleOK);
        private static HandleInfoResult<T> _FailResult = new HandleInfoResult<T>(EMHandleResult.handleFail);

        public HandleInfoResult()
        {

        }

        public HandleInfoResult(EMHandleResult pResult)
            : base(pResult)
        {

        }

        public HandleInfoResult(EMHandleResult pResult, T pValue)
            : base(pResult, pValue)
        {
        }

        public HandleInfoResult(EMHandleResult pResult, string pInfo)
            : base(pResult, pInfo)
        {

        }

        /// <summary>
        /// Overwrites mInfo instead of appending to it; use appendInfo or appendInfoLine to keep
        /// earlier text.
        /// </summary>
        public void setInfo(EMHandleResult pResult, string pInfo)
        {
            mResult = pResult; 
            mInfo = pInfo;
        }

        public new HandleInfoResult<T> getSelf()
        {
            return this;
        }

        /// <summary>
        /// handleEnd counts as success alongside handleOK, and handleCancel counts as failure
        /// alongside handleFail; any other value maps to resultDoNothing. Only mInfo is carried
        /// over, not the value, status or exception.
        /// </summary>
        public SuccessFailResult toSuccessFailResult()
        {
            SuccessFailResult retResult = new SuccessFailResult();
            switch(mResult)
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
        /// Uses the same mapping as toSuccessFailResult, but the result is typed by T and also
        /// receives a copy of mValue.
        /// </summary>
        public SuccessFailResult<T> toSuccessFailResultT()
        {
            SuccessFailResult<T> retResult = new SuccessFailResult<T>();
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
            retResult.mValue = mValue;
            return retResult;
        }

        /// <summary>
        /// If a caller wrote info into the shared instance or changed its mResult, a fresh one
        /// replaces it before it is returned. Other mutations, such as the value, status or extend
        /// data, are not detected and stay shared.
        /// </summary>
        public static HandleInfoResult<T> mOKResult
        {
            get
            {
                // Example: after a caller runs mOKResult.appendInfo("x"), mInfo is "x", so the
                // next get builds a fresh handleOK instance while earlier holders keep the changed
                // one.
                if (!string.IsNullOrEmpty(_OKResult.mInfo) || _OKResult.mResult != EMHandleResult.handleOK)
                {
                    _OKResult = new HandleInfoResult<T>(EMHandleResult.handleOK);
                }

                return _OKResult;
            }
        }

        public static HandleInfoResult<T> mFailResult
        {
            get
            {
                if (!string.IsNullOrEmpty(_FailResult.mInfo) || _FailResult.mResult != EMHandleResult.handleFail)
                {
                    _FailResult = new HandleInfoResult<T>(EMHandleResult.handleFail);
                }

                return _FailResult;
            }
        }

        /// <summary>
        /// pResult is stored as given together with pInfo; the result code is not restricted.
        /// </summary>
        public static HandleInfoResult<T> createNotOKResult(EMHandleResult pResult, string pInfo)
        {
            return new HandleInfoResult<T>(pResult, pInfo);
        }

        public static HandleInfoResult<T> createOKResult(T pValue)
        {
            return new HandleInfoResult<T>(EMHandleResult.handleOK, pValue);
        }
    }
}
