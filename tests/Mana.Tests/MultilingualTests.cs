/*
 * Tests MultilingualHelper and MultilingualConfig: where the config file is found, saving it,
 * applying its language to the thread cultures, the localized language list, and how the enum maps
 * to the stored string. The constructor creates a fresh temp folder with a bin subfolder and makes
 * bin the current directory. Dispose puts back the directory and both cultures before deleting the
 * folder, because the current directory is process-wide.
 */
using System;
using System.Globalization;
using System.IO;
using System.Threading;
using Mana.Contracts.Share;
using Mana.Multilingual;
using Xunit;

namespace Mana.Tests
{
    /// <summary>
    /// Each test runs in a folder of its own and restores the folder and thread cultures.
    /// </summary>
    public class MultilingualTests : IDisposable
    {
        readonly string mOldFolder = Directory.GetCurrentDirectory();
        readonly CultureInfo mOldCulture = Thread.CurrentThread.CurrentCulture;
        readonly CultureInfo mOldUICulture = Thread.CurrentThread.CurrentUICulture;
        /// <summary>
        /// A GUID in "N" form gives each test instance a folder of its own.
        /// </summary>
        readonly string mFolder = Path.Combine(Path.GetTempPath(), "multilingual-" + Guid.NewGuid().ToString("N"));

        public MultilingualTests()
        {
            // Working from bin leaves mFolder one level up, which the search-depth test relies on.
            Directory.CreateDirectory(Path.Combine(mFolder, "bin"));
            Directory.SetCurrentDirectory(Path.Combine(mFolder, "bin"));
        }

        public void Dispose()
        {
            // The folder can only be deleted after it stops being the process's current directory,
            // so this line comes first.
            Directory.SetCurrentDirectory(mOldFolder);
            Thread.CurrentThread.CurrentCulture = mOldCulture;
            Thread.CurrentThread.CurrentUICulture = mOldUICulture;
            Directory.Delete(mFolder, true);
        }

        void writeConfig(string pFolder, string pLanguage)
        {
            // Writes a minimal JSON file that holds only mLanguage.
            File.WriteAllText(Path.Combine(pFolder, "MultilingualConfig.json"), "{\"mLanguage\":\"" + pLanguage + "\"}");
        }

        [Fact]
        public void ConfigIsFoundHereOrLevelsUpAndMissingThrows()
        {
            // No config exists yet, so the default constructor throws a plain Exception naming the
            // file.
            var missing = Assert.Throws<Exception>(() => new MultilingualHelper());
            Assert.Equal("File[MultilingualConfig.json] not found", missing.Message);
            writeConfig(mFolder, "en");
            // The file sits one level above bin: with an argument of 1 it is found, and with 0 the
            // constructor throws.
            Assert.Equal("en", new MultilingualHelper(1).mConfig.mLanguage);
            Assert.Throws<Exception>(() => new MultilingualHelper(0));
            // Back in the folder the run started from, the config found there maps to cn.
            Directory.SetCurrentDirectory(mOldFolder);
            Assert.Equal(EMLanguage.cn, new MultilingualHelper().mConfig.mLanguageEM);
        }

        [Fact]
        public void SaveWritesTheConfigBackAndClearsChanged()
        {
            writeConfig(Directory.GetCurrentDirectory(), "cn");
            var helper = new MultilingualHelper();
            // Setting the enum marks the config as changed. saveConfig succeeds and clears the
            // flag, and a new helper then reads en from the file.
            helper.mConfig.mLanguageEM = EMLanguage.en;
            Assert.True(helper.mConfig.mChanged);
            Assert.Equal(EMSuccessFail.resultSuccess, helper.saveConfig().mResult);
            Assert.False(helper.mConfig.mChanged);
            Assert.Equal(EMLanguage.en, new MultilingualHelper().mConfig.mLanguageEM);
        }

        [Fact]
        public void CultureFollowsEnAndDeOnly()
        {
            // "en-US" is applied as "en" to both the UI and the formatting culture, so the region
            // is dropped. "de" is applied the same way.
            writeConfig(Directory.GetCurrentDirectory(), "en-US");
            var helper = new MultilingualHelper();
            Assert.Equal(EMSuccessFail.resultSuccess, helper.applyCultureByConfig().mResult);
            Assert.Equal("en", Thread.CurrentThread.CurrentUICulture.Name);
            Assert.Equal("en", Thread.CurrentThread.CurrentCulture.Name);
            helper.mConfig.mLanguage = "de";
            helper.applyCultureByConfig();
            Assert.Equal("de", Thread.CurrentThread.CurrentUICulture.Name);
            Assert.Equal("de", Thread.CurrentThread.CurrentCulture.Name);
            // "cn" gives do-nothing and leaves the cultures at de.
            helper.mConfig.mLanguage = "cn";
            Assert.Equal(EMSuccessFail.resultDoNothing, helper.applyCultureByConfig().mResult);
            Assert.Equal("de", Thread.CurrentThread.CurrentUICulture.Name);
        }

        [Fact]
        public void LanguageListIsInTheCurrentUICulture()
        {
            writeConfig(Directory.GetCurrentDirectory(), "cn");
            var helper = new MultilingualHelper();
            // Under the invariant culture the neutral resource texts come back, and under en the
            // English ones. Both lists are in the order cn, en.
            Thread.CurrentThread.CurrentUICulture = CultureInfo.InvariantCulture;
            var list = helper.getLanguageList();
            Assert.Equal(new[] { EMLanguage.cn, EMLanguage.en }, list.ConvertAll(p => p.mValue).ToArray());
            Assert.Equal(new[] { "中文", "英文" }, list.ConvertAll(p => p.mText).ToArray());
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en");
            Assert.Equal(new[] { "Chinese", "English" }, helper.getLanguageList().ConvertAll(p => p.mText).ToArray());
        }

        [Fact]
        public void LanguageEnumMarksChangedOnlyOnARealChange()
        {
            // The string is matched without regard to case, and "fr" and "99" both fall back to
            // cn.
            var config = new MultilingualConfig { mLanguage = "EN" };
            Assert.Equal(EMLanguage.en, config.mLanguageEM);
            Assert.Equal(EMLanguage.cn, new MultilingualConfig { mLanguage = "fr" }.mLanguageEM);
            Assert.Equal(EMLanguage.cn, new MultilingualConfig { mLanguage = "99" }.mLanguageEM);
            // Assigning the value already held leaves mChanged false. Assigning 0, which matches
            // no member, keeps the stored "EN". A real change writes "cn" in lower case and marks
            // the config changed.
            config.mLanguageEM = EMLanguage.en;
            Assert.False(config.mChanged);
            config.mLanguageEM = 0;
            Assert.Equal("EN", config.mLanguage);
            config.mLanguageEM = EMLanguage.cn;
            Assert.True(config.mChanged);
            Assert.Equal("cn", config.mLanguage);
        }
    }
}
