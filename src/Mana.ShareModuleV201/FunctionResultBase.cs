/*
 * Holds the outcome of an operation as a result code, a status, a value and an info string. It
 * also carries an exception, a shown-message flag and a key/value bag for extra data that is
 * created on first use. Subclasses fix the three type parameters and add factories and
 * conversions. The constructors only fill fields, and setStatus is the one helper that writes
 * result and status together. Json.NET serialization is opt-in here, so only mResult, mValue,
 * mStatus and mInfo are written; the exception, the flag and the extend dictionary are left out of
 * JSON.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace Mana.ShareModuleV201
{
    [Serializable()]
    [JsonObject(MemberSerialization.OptIn)]
    public abstract class FunctionResultBase<TResult, TStatus, TValue>
    {
        private TResult _mResult;
        [JsonProperty()]
        public TResult mResult
        {
            get
            {
                return _mResult;
            }
            set
            {
                _mResult = value;
            }
        }

        /// <summary>
        /// A public field rather than a property, but it is still serialized because it carries
        /// JsonProperty.
        /// </summary>
        [JsonProperty()]
        public TValue mValue;
        private TStatus _mStatus;
        [JsonProperty()]
        public TStatus mStatus
        {
            get
            {
                return _mStatus;
            }
            set
            {
                _mStatus = value;
            }
        }

        private string _mInfo;
        [JsonProperty()]
        public string mInfo
        {
            get
            {
                return _mInfo;
            }
            set
            {
                _mInfo = value;
            }
        }

        public bool mMsgShowed;

        public Exception mException;

        /// <summary>
        /// Stays null until the first addExtend call; getExtend treats null as empty.
        /// </summary>
        public Dictionary<String, Object> _Dictionary;
        public void addExtend(String pKey, Object pValue)
        {
            if(_Dictionary == null)
            {
                _Dictionary = new Dictionary<string, object>();
            }

            // Dictionary.Add throws ArgumentException when the key is already present, so each key
            // can be added only once.
            _Dictionary.Add(pKey, pValue);
        }

        public Object getExtend(String pKey, Object pDefault = null)
        {
            if (_Dictionary == null)
            {
                return pDefault;
            }
            else
            {
                // Once the dictionary exists, a null key throws here; while the dictionary is
                // still null, the method returns pDefault instead.
                if(_Dictionary.ContainsKey(pKey))
                {
                    return _Dictionary[pKey];
                }
                else
                {
                    return pDefault;
                }
            }
        }

        public string getExceptionInfo()
        {
            if (mException != null)
            {
                return mException.Message;
            }
            else
            {
                return string.Empty;
            }
        }

        public virtual string getInfoWithException()
        {
            string tExpInfo = getExceptionInfo();
            if(string.IsNullOrEmpty(tExpInfo))
            {
                return mInfo;
            }
            else
            {
                // Example: mInfo "Save failed" with exception message "Disk full" gives "Save
                // failed:Disk full"; a null mInfo gives ":Disk full".
                return mInfo + ":" + tExpInfo;
            }
        }

        public FunctionResultBase()
        {
            mMsgShowed = false;
            mException = null;
        }

        public FunctionResultBase(TResult pResult)
        {
            mMsgShowed = false;
            mException = null;
            mResult = pResult;
        }

        public FunctionResultBase(TResult pResult, TStatus pStatus)
        {
            mMsgShowed = false;
            mException = null;
            setStatus(pResult, pStatus);
        }
        
        public FunctionResultBase(TResult pResult, string pInfo)
        {
            mMsgShowed = false;
            mException = null;
            mResult = pResult;
            mInfo = pInfo;
        }

        /// <summary>
        /// Chains to the status constructor, which resets the flag and exception and calls
        /// setStatus, and only then stores the value.
        /// </summary>
        public FunctionResultBase(TResult pResult, TStatus pStatus, TValue pValue)
            : this(pResult, pStatus)
        {
            mValue = pValue;
        }

        public FunctionResultBase(TResult pResult, TValue pValue)
        {
            mMsgShowed = false;
            mException = null;
            mResult = pResult;
            mValue = pValue;
        }

        public virtual FunctionResultBase<TResult, TStatus, TValue> getSelf()
        {
            return this;
        }

        protected void setStatus(TResult pResult, TStatus pStatus)
        {
            mResult = pResult;
            mStatus = pStatus;
        }
    }
}
