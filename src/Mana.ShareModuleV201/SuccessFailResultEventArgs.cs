/*
 * Event argument types that hand a SuccessFailResult to event handlers, one for results carrying a
 * typed value and one for the plain form; each constructor only stores the result it receives in a
 * public field.
 */
using System;
using Mana.ShareModule;

namespace Mana.ShareModuleV201
{
    public class SuccessFailResultEventArgs<TValue>
                : EventArgs
    {
        public SuccessFailResult<TValue> mSuccessFailResult;

        /// <summary>
        /// sender is accepted but not stored.
        /// </summary>
        public SuccessFailResultEventArgs(Object sender, SuccessFailResult<TValue> pSuccessFailResult)
        {
            mSuccessFailResult = pSuccessFailResult;
        }
    }

    /// <summary>
    /// Non-generic counterpart; unlike the generic form, its constructor takes no sender argument.
    /// </summary>
    public class SuccessFailResultEventArgs
        : EventArgs
    {
        public SuccessFailResult mSuccessFailResult;

        public SuccessFailResultEventArgs(SuccessFailResult pSuccessFailResult)
        {
            mSuccessFailResult = pSuccessFailResult;
        }
    }
}
