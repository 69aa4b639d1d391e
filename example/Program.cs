using System;
using System.Threading;
using Mana.Contracts.Share;
using Mana.Multilingual;
using Mana.ShareModule;
using Mana.ShareModuleV201;
using SNHelper;

namespace Example
{
    /// <summary>
    /// Calls each part once, on input it makes, and prints what comes back. Run it in its output
    /// folder (MultilingualConfig.json is there) with Azurite's table service on 127.0.0.1:10002.
    /// </summary>
    static class Program
    {
        static void Main()
        {
            // 003: a chain that stops at its first failure, and a conversion of the outcome.
            SuccessFailResult chain = SuccessFailResult.doFuncListBasic(SuccessFailResult.mSuccess,
                () => SuccessFailResult.createSuccess("checked input"),
                () => SuccessFailResult.createFail("disk full", "E42"),
                () => SuccessFailResult.createSuccess("never runs"));
            Console.WriteLine($"003 chain: {chain.mResult} \"{chain.mInfo}\" code {chain.mErrCode}; as yes/no: {chain.toYesNoResult().mResult}");

            // 005: a handle result with a value, converted to a success/fail result.
            var handled = HandleInfoResult<string>.createOKResult("job 7").toSuccessFailResultT();
            Console.WriteLine($"005 handle result: {handled.mResult} with value \"{handled.mValue}\"");

            // 002: the languages, in the current UI culture, from the default config beside the program.
            var languages = new MultilingualHelper().getLanguageList();
            Console.WriteLine("002 languages: " + string.Join(", ", languages.ConvertAll(p => $"{p.mValue}={p.mText}")));

            // 004: a serial number written to the dongle and read back.
            using (var dog = new Mana.SNHelper.SuperDog())
            {
                Console.WriteLine($"004 SuperDog write: {dog.writeDogStr("SN-2026-0001").mInfo}; read: \"{dog.readDogStr(0, 12).mValue}\"");
            }

            // 006: the same through the native driver, and a table created and checked in Azurite.
            var myDog = new MyDog();
            var written = myDog.writeDog_Str(0, 12, "SN-2026-0002");
            Console.WriteLine($"006 MyDog write: {written.mResult}; read: \"{myDog.readDog_Str(0, 12).mValue}\"");
            const string storage = "UseDevelopmentStorage=true";
            var created = Common.createTableAsync(storage, "ExampleTable").Result;
            var exists = Common.CheckTableExistAsync(storage, "ExampleTable", null, new CancellationTokenSource()).Result;
            Console.WriteLine($"006 table: create {created.mResult}, exists {exists.mResult}");
        }
    }
}
