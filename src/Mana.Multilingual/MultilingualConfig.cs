using Newtonsoft.Json;
using System;

namespace Mana.Multilingual
{
    /// <summary>
    /// 多国语言配置类
    /// </summary>
    [JsonObject(MemberSerialization = MemberSerialization.OptIn)]
    public class MultilingualConfig
    {
        /// <summary>
        /// 语言标识,例如:cn,en
        /// </summary>
        [JsonProperty]
        public String mLanguage { get; set; }
        /// <summary>
        /// 相对于文件，是否发生了变化,True表示变化了
        /// </summary>
        public Boolean mChanged { get; set; }

        /// <summary>
        /// 语言,采用枚举表达
        /// </summary>
        public EMLanguage mLanguageEM
        {
            get
            {
                ///默认返回中文
                var result = EMLanguage.cn;
                // Enum.TryParse ignores case here and also accepts numeric text, so "EN" and "2"
                // both give en; a number that names no member gives the default.
                if (!Enum.TryParse(mLanguage,true, out result) || !Enum.IsDefined(typeof(EMLanguage), result)) result = EMLanguage.cn;
                return result;
            }
            set
            {
                // Zero is not a declared member, so the default value is ignored and leaves the
                // text and the flag as they are.
                if (value == 0)
                {
                    return;
                }
                var valueString = value.ToString();
                // Only a real change marks the config dirty, so setting "cn" over "CN" keeps
                // mChanged false.
                if (!StringComparer.CurrentCultureIgnoreCase.Equals(mLanguage, valueString))
                {
                    mLanguage = valueString;
                    mChanged = true;
                }
            }
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        public MultilingualConfig()
        {
            mLanguage = "cn";
        }
    }
}
