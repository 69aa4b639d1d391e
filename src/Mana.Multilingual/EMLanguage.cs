using Mana.ShareModule;

namespace Mana.Multilingual
{
    /// <summary>
    /// 支持的语言
    /// </summary>
    public enum EMLanguage
    {
        /// <summary>
        /// 中文
        /// </summary>
        [SRDescription(typeof(MultiLangualEnum), nameof(MultiLangualEnum.rEMLanguage_cn))]
        cn = 1,

        /// <summary>
        /// 英文
        /// </summary>
        [SRDescription(typeof(MultiLangualEnum), nameof(MultiLangualEnum.rEMLanguage_en))]
        en = 2
    }
}
