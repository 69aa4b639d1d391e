using System;

namespace Mana.Contracts.Share
{
    /// <summary>
    /// Contract for carrying two values of independent types, with both readable and writable.
    /// </summary>
    public interface ITwoValue<TValue1, TValue2>
    {
        TValue1 mValue1 { get; set; }
        TValue2 mValue2 { get; set; }
    }

    /// <summary>
    /// 两值传值类
    /// </summary>
    /// <typeparam name="T1">值类型1</typeparam>
    /// <typeparam name="T2">值类型2</typeparam>
    public class TwoEventArgs<T1, T2> : EventArgs, ITwoValue<T1, T2>
    {
        /// <summary>
        /// 传递的值1的别名
        /// </summary>
        public T1 m1 { get => mValue1; set => mValue1 = value; }
        /// <summary>
        /// 传递的值2的别名
        /// </summary>
        public T2 m2 { get => mValue2; set => mValue2 = value; }
        /// <summary>
        /// 传递的值1
        /// </summary>
        public T1 mValue1 { get; set; }
        /// <summary>
        /// 传递的值2
        /// </summary>
        public T2 mValue2 { get; set; }
        /// <summary>
        /// 初始化传值类
        /// </summary>
        /// <param name="pValue1">传递的值1</param>
        /// <param name="pValue2">传递的值2</param>
        public TwoEventArgs(T1 pValue1, T2 pValue2)
        {
            // m1 and m2 read and write these same properties, so a value set through either name
            // is seen through the other.
            mValue1 = pValue1; mValue2 = pValue2;
        }
    }
}
