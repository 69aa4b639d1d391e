using System;
using System.Threading;

namespace Mana.Contracts.Share
{
    public interface IOneValue<TValue>
    {
        TValue mValue { get; set; }
    }

    public interface IThreeValue<TValue1, TValue2, TValue3>
    {
        TValue1 mValue1 { get; set; }
        TValue2 mValue2 { get; set; }
        TValue3 mValue3 { get; set; }
    }


    /// <summary>
    /// TResult is the outcome, TStatus the state or next step, and TValue the payload. Time, info,
    /// exception and extension data travel with every result.
    /// </summary>
    public interface IFunctionResult<TResult, TStatus, TValue>
    {
        /// <summary>
        /// Returns the result through its interface type, so calls can be chained without a cast.
        /// </summary>
        IFunctionResult<TResult, TStatus, TValue> getSelf();

        TResult mResult { get; set; }
        TStatus mStatus { get; set; }
        TValue mValue { get; set; }
        DateTime mTime { get; set; }
        string mInfo { get; set; }
        Exception mException { get; set; }

        /// <summary>
        /// 添加额外的属性
        /// </summary>
        /// <param name="pKey">属性标识</param>
        /// <param name="pValue">属性值</param>
        void addExtend(string pKey, Object pValue);
        /// <summary>
        /// 获取额外的默认属性
        /// </summary>
        /// <param name="pKey">属性标识</param>
        /// <param name="pDefault">默认值</param>
        /// <returns>属性值</returns>
        Object getExtend(string pKey, object pDefault = null);

        /// <summary>
        /// 获取异常信息
        /// </summary>
        /// <returns>异常信息</returns>
        string getExceptionInfo();

        /// <summary>
        /// 获取带后续信息和异常的总信息
        /// </summary>
        /// <returns>总信息</returns>

        string getInfoWithException();

        /// <summary>
        /// 设置自定义数据
        /// </summary>
        /// <typeparam name="TCustom">自定义数据类型</typeparam>
        /// <param name="pCustomData">自定义数据</param>
        void setCustomData<TCustom>(TCustom pCustomData);

        /// <summary>
        /// 获取自定义数据
        /// </summary>
        /// <typeparam name="TCustom">自定义数据类型</typeparam>
        /// <returns>由自定义数据类型定义的类实例</returns>
        TCustom getCustomData<TCustom>();

        /// <summary>
        /// 消息是否已经在异常处理器显示过。
        /// 如果为False，表示要由异常处理器显示一次
        /// </summary>
        bool mMsgShowed { get; set; }

        /// <summary>
        /// 后续操作函数，如果有不为空其形式应该为ParameterizedThreadStart(parameter),用于后续异步操作
        /// </summary>
        ParameterizedThreadStart mCallBack { get; set; }
    }

    /// <summary>
    /// Fixes the outcome to EMSuccessFail and the status to EMNextStep, leaving only the payload
    /// type open.
    /// </summary>
    public interface ISuccessFailResult<TValue> : IFunctionResult<EMSuccessFail, EMNextStep, TValue>
    {
        ISuccessFailResult toISuccessFailResult();
        /// <summary>
        /// Gives a result with a different payload type; pValue is the new payload.
        /// </summary>
        ISuccessFailResult<TValue2> toISuccessFailResult<TValue2>(TValue2 pValue);
    }

    /// <summary>
    /// The success/fail result whose payload is an int.
    /// </summary>
    public interface ISuccessFailResult : ISuccessFailResult<int>
    {
    }

    /// <summary>
    /// Fixes the outcome to EMYesNo and the status to EMNextStep, leaving only the payload type open.
    /// </summary>
    public interface IYesNoResult<TValue> : IFunctionResult<EMYesNo, EMNextStep, TValue>
    {
    }

    /// <summary>
    /// The yes/no result whose payload is an int.
    /// </summary>
    public interface IYesNoResult : IYesNoResult<int>
    {
    }
}
