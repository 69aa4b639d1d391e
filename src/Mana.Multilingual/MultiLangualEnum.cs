namespace Mana.Multilingual
{
    /// <summary>
    /// Names the resources of MultiLangualEnum.resx, which is embedded under this type's full name.
    /// </summary>
    public class MultiLangualEnum
    {
        public const string rEMLanguage_cn = nameof(rEMLanguage_cn);
        public const string rEMLanguage_en = nameof(rEMLanguage_en);
    }
}
