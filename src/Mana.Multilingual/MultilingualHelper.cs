/*
 * Loads a language setting from a JSON file and keeps it in a MultilingualConfig. The file is
 * searched for in a chosen number of parent directories above the working directory, then in the
 * working directory itself. The helper can also write the setting back and switch the current
 * thread's culture from it. The constructor stores the search level and file name, starts with a
 * default config, then loads, throwing if the lookup or the JSON read fails. Loading and saving
 * both resolve the path through createJsonConfigFilePath, so saving only succeeds while the file
 * already exists in one of those two places.
 */
using Mana.Contracts.Share;
using Mana.ShareModule;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Threading;

namespace Mana.Multilingual
{
    /// <summary>
    /// 多国语言辅助类
    /// </summary>
    public class MultilingualHelper
    {
        #region Property

        /// <summary>
        /// 配置
        /// </summary>
        public MultilingualConfig mConfig;

        /// <summary>
        /// 语言
        /// </summary>
        public String mLanguage { get; set; }

        /// <summary>
        /// 配置文件名称
        /// </summary>
        public String mJsonFileName { get; set; }

        /// <summary>
        ///配置文件的相对路径，向上级目录寻找 
        /// </summary>
        public Byte mJsonFileParentLevel { get; set; }

        #endregion

        #region Constructor

        /// <summary>
        /// 构造函数
        /// </summary>
        public MultilingualHelper()
            : this(0)
        {

        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="pJsonFileParentLevel"></param>
        public MultilingualHelper(Byte pJsonFileParentLevel)
            : this(pJsonFileParentLevel, "MultilingualConfig.json")
        {

        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="pJsonFileParentLevel"></param>
        /// <param name="pJsonFileName"></param>
        public MultilingualHelper(Byte pJsonFileParentLevel, string pJsonFileName)
        {
            // Both values are set before loading because createJsonConfigFilePath reads them and
            // may reset them to their defaults.
            mJsonFileParentLevel = pJsonFileParentLevel;
            mJsonFileName = pJsonFileName;
            ///创建配置文件
            mConfig = new MultilingualConfig();
            // 加载配置文件
            var loadResult = loadJsonConfigFile();
            // A missing file also ends up here, because the path lookup fails when neither
            // candidate exists, so construction throws instead of keeping the default "cn" config.
            if (loadResult.mResult == EMSuccessFail.Fail)
            {
                throw new Exception(loadResult.mInfo);
            }
        }

        #endregion

        #region Method

        /// <summary>
        /// 创建配置文件路径
        /// </summary>
        /// <returns></returns>
        private SuccessFailResult<string> createJsonConfigFilePath()
        {
            // 检查配置文件夹的级别
            if (mJsonFileParentLevel <= 0)
            {
                // 默认当前目录
                mJsonFileParentLevel = 0;
            }
            // 检查配置文件名称
            if (string.IsNullOrEmpty(mJsonFileName))
            {
                // 默认名称
                mJsonFileName = "MultilingualConfig.json";
            }
            // 检查配置文件的当前路径
            var directoryInfo = new DirectoryInfo(Directory.GetCurrentDirectory());
            // Moves up one directory per level and stops early at the root; for example, level 2
            // from /app/bin/x ends at /app, and level 0 stays in the working directory.
            for (var level = mJsonFileParentLevel; level > 0; level--)
            {
                if (directoryInfo.Parent == null)
                {
                    break;
                }
                directoryInfo = directoryInfo.Parent;
            }
            // 文件路径
            var path = Path.Combine(directoryInfo.FullName, Path.GetFileName(mJsonFileName));
            // Path.GetFileName keeps only the bare name, so any directory part given in
            // mJsonFileName is ignored when building both candidates.
            if (File.Exists(path))
            {
                return SuccessFailResult<string>.createSuccess(path); ;
            }
            // 当前路径
            path = Path.Combine(Directory.GetCurrentDirectory(), Path.GetFileName(mJsonFileName));
            // This is the fallback to the working directory; when the level is 0, it repeats the
            // same check as the first candidate.
            if (File.Exists(path))
            {
                return SuccessFailResult<string>.createSuccess(path); ;
            }
            return SuccessFailResult<string>.createFail($"File[{mJsonFileName}] not found");
        }

        /// <summary>
        /// 加载语言配置
        /// </summary>
        /// <returns></returns>
        private SuccessFailResult loadJsonConfigFile()
        {
            // 创建json配置文件路径
            var createJsonFileResult = createJsonConfigFilePath();
            if (createJsonFileResult.mResult != EMSuccessFail.Success)
            {
                return createJsonFileResult.toSuccessFailResult();
            }
            // 默认不存在就不处理
            if (!File.Exists(createJsonFileResult.mValue))
            {
                // The path was confirmed to exist just before, so this branch only runs if the
                // file vanishes in between, and the constructor does not treat it as a failure.
                return SuccessFailResult.mDoNothing;
            }
            var streamReader = new StreamReader(createJsonFileResult.mValue);
            var json = streamReader.ReadToEnd();
            streamReader.Close();

            try
            {
                ///0,转化为Json对象
                mConfig = JsonConvert.DeserializeObject<MultilingualConfig>(json);
                return SuccessFailResult.mSuccess;
            }
            catch (Exception exception)
            {
                return SuccessFailResult.createFail("An error occurred reading the configuration file:" + exception.Message);
            }
        }

        /// <summary>
        /// 保存配置
        /// </summary>
        /// <returns></returns>
        public SuccessFailResult saveConfig()
        {
            // 创建json配置文件路径
            var createJsonFileResult = createJsonConfigFilePath();
            if (createJsonFileResult.mResult != EMSuccessFail.Success)
            {
                return createJsonFileResult.toSuccessFailResult();
            }
            // Opening the writer truncates the existing file before anything is serialized.
            var streamWriter = new StreamWriter(createJsonFileResult.mValue);

            try
            {
                // With opt-in serialization, only mLanguage is written.
                var json = JsonConvert.SerializeObject(mConfig);
                streamWriter.Write(json);
                streamWriter.Close();
                // The flag is cleared only after the write succeeds, so a failed save leaves the
                // config marked as changed.
                mConfig.mChanged = false;
                return SuccessFailResult.mSuccess;
            }
            catch (Exception exception)
            {
                return SuccessFailResult.createFail("An error occurred save the configuration file:" + exception.Message);
            }
        }

        /// <summary>
        /// 应用配置的语言设置
        /// </summary>
        /// <returns></returns>
        public SuccessFailResult applyCultureByConfig()
        {
            if (mConfig == null)
            {
                return SuccessFailResult.mDoNothing;
            }
            if (string.IsNullOrWhiteSpace(mConfig.mLanguage))
            {
                return SuccessFailResult.mDoNothing;
            }
            // This is a case-insensitive prefix match, so "en", "EN" and "en-US" all select the
            // "en" culture.
            if (mConfig.mLanguage.StartsWith("en", StringComparison.OrdinalIgnoreCase))
            {
                // 更改线程 UI 区域性。
                Thread.CurrentThread.CurrentUICulture = new CultureInfo("en");
                // CultureInfo.CurrentUICulture reads the thread UI culture just assigned, so
                // formatting and resource lookup use the same culture.
                Thread.CurrentThread.CurrentCulture = CultureInfo.CurrentUICulture;
                return SuccessFailResult.mSuccess;
            }
            // "de" is matched here although EMLanguage has no such member; any other value,
            // including "cn", leaves the thread cultures untouched and returns mDoNothing.
            if (mConfig.mLanguage.StartsWith("de", StringComparison.OrdinalIgnoreCase))
            {
                // 更改线程 UI 区域性。
                Thread.CurrentThread.CurrentUICulture = new CultureInfo("de");
                // 更改线程区域性。
                Thread.CurrentThread.CurrentCulture = CultureInfo.CurrentUICulture;
                return SuccessFailResult.mSuccess;
            }
            return SuccessFailResult.mDoNothing;
        }

        /// <summary>
        /// 获得支持的语言列表
        /// </summary>
        /// <returns></returns>
        public List<ValueObject<EMLanguage>> getLanguageList()
        {
            // Delegates to EnumHelper for EMLanguage, whose members carry SRDescription
            // attributes.
            return EnumHelper.getValueDescriptionList<EMLanguage>();
        }
        #endregion
    }
}
