/*
 * Adds info-text editing on top of FunctionResultBase, with virtual append and insert helpers that
 * subclasses may override.
 */
using System;
using Newtonsoft.Json;

namespace Mana.ShareModuleV201
{
    [Serializable()]
    [JsonObject(MemberSerialization.OptIn)]
    public abstract class InfoResultBase<TResult, TStatus, TValue>
        : FunctionResultBase<TResult, TStatus, TValue>
    {
        public InfoResultBase()
        {

        }

        public InfoResultBase(TResult pResult)
            : base(pResult)
        {

        }

        public InfoResultBase(TResult pResult, TValue pValue)
            : base(pResult, pValue)
        {
        }

        public InfoResultBase(TResult pResult, string pInfo)
            : base(pResult, pInfo)
        {

        }

        public virtual void appendInfo(string pInfo)
        {
            mInfo += pInfo;
        }

        public virtual void appendInfoLine(string pInfo)
        {
            // A null mInfo concatenates as empty, so appendInfoLine("a") on a fresh result yields
            // a leading break: "\r\na".
            mInfo += ("\r\n" + pInfo);
        }

        public virtual void insertInfo(string pInfo)
        {
            mInfo = pInfo + mInfo;
        }

        public virtual void insertInfoLine(string pInfo)
        {
            // Likewise, on a null mInfo insertInfoLine("a") yields "a\r\n", with a trailing break.
            mInfo = pInfo + "\r\n" + mInfo;
        }

        public InfoResultBase<TResult, TStatus, TValue> getSelf()
        {
            return this;
        }
    }
}
