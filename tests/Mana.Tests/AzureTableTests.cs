/*
 * Tests Common's table helpers against local development storage, with results read through
 * Task.Result. A bad connection string comes back as a fail or unknown result instead of an
 * exception. Creating a table succeeds the first time and reports do-nothing after that. Existence
 * checks answer yes, no, or unknown.
 */
using System;
using System.Threading;
using Mana.Contracts.Share;
using SNHelper;
using Xunit;

namespace Mana.Tests
{
    /// <summary>
    /// Common's table helpers, against the Azurite table service that the test command starts on loopback.
    /// </summary>
    public class AzureTableTests
    {
        /// <summary>
        /// The storage SDK reads this shorthand as the local emulator's well-known account on
        /// loopback endpoints.
        /// </summary>
        const string cDevelopmentStorage = "UseDevelopmentStorage=true";
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own table. The "t"
        /// prefix and the hyphen-free "N" format keep the name to letters and digits, starting with
        /// a letter, as table names require.
        /// </summary>
        readonly string mTableName = "t" + Guid.NewGuid().ToString("N");

        [Fact]
        public void BadConnectionStringGivesFailResults()
        {
            // The parse failure is reported through the result, and its info begins with the SDK's
            // message.
            var account = Common.CreateStorageAccountFromConnectionString("not a connection string");
            Assert.True(account.isFail());
            Assert.StartsWith("Invalid storage account information provided.", account.mInfo);
            // A null connection string gives a fail result with no table, while a valid one gives
            // a table object with the requested name.
            var table = Common.GetCloudTable(null, mTableName);
            Assert.True(table.isFail());
            Assert.Null(table.mValue);
            Assert.Equal(mTableName, Common.GetCloudTable(cDevelopmentStorage, mTableName).mValue.Name);
            Assert.True(Common.createTableAsync("not a connection string", mTableName).Result.isFail());
        }

        [Fact]
        public void TableIsCreatedOnceThenLeftAsItIs()
        {
            var created = Common.createTableAsync(cDevelopmentStorage, mTableName).Result;
            Assert.True(created.isSuccess, created.mInfo);
            Assert.Equal(mTableName, created.mValue.Name);
            // Creating the same name again is do-nothing rather than fail, and the existing table
            // still comes back.
            var again = Common.createTableAsync(cDevelopmentStorage, mTableName).Result;
            Assert.Equal(EMSuccessFail.resultDoNothing, again.mResult);
            Assert.Equal(mTableName, again.mValue.Name);
        }

        [Fact]
        public void TableExistenceIsYesNoOrUnknown()
        {
            // Wait makes sure the table exists before the first check runs.
            Common.createTableAsync(cDevelopmentStorage, mTableName).Wait();
            Assert.Equal(EMYesNo.resultYes, Common.CheckTableExistAsync(cDevelopmentStorage, mTableName, null, new CancellationTokenSource()).Result.mResult);
            // Adding "x" gives a name that was never created, so the answer is No.
            Assert.Equal(EMYesNo.resultNo, Common.CheckTableExistAsync(cDevelopmentStorage, mTableName + "x", null, new CancellationTokenSource()).Result.mResult);
            var bad = Common.CheckTableExistAsync("not a connection string", mTableName, null, new CancellationTokenSource()).Result;
            Assert.Equal(EMYesNo.resultUnknown, bad.mResult);
            Assert.StartsWith("Invalid storage account information provided.", bad.mInfo);
            // A token cancelled before the call also yields Unknown, not a thrown exception.
            var cancelled = new CancellationTokenSource();
            cancelled.Cancel();
            Assert.Equal(EMYesNo.resultUnknown, Common.CheckTableExistAsync(cDevelopmentStorage, mTableName, null, cancelled).Result.mResult);
        }
    }
}
