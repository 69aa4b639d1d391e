/*
 * Builds Azure Table storage objects from a connection string and reports every outcome as a
 * SuccessFailResult or YesNoResult value instead of letting exceptions escape.
 * CreateStorageAccountFromConnectionString is the shared first step: GetCloudTable,
 * createTableAsync and CheckTableExistAsync each parse the account through it and stop with its
 * failure info if parsing fails. Otherwise they build a table client and a table reference. Only
 * createTableAsync and CheckTableExistAsync contact the service; GetCloudTable hands back a
 * reference without checking that the table exists.
 */
using Mana.ShareModule;
using Mana.ShareModuleV201;
using System;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.Azure.Cosmos.Table;
namespace SNHelper
{
    public class Common
    {

        /*
         * 创建账户对象,从连接字符串
         */
        public static SuccessFailResult<CloudStorageAccount> CreateStorageAccountFromConnectionString(string pStorageConnStr)
        {
            try
            {
                // Parse throws on a malformed string; the catches below turn each exception into a
                // failure result.
                CloudStorageAccount storageAccount = CloudStorageAccount.Parse(pStorageConnStr);
                return SuccessFailResult<CloudStorageAccount>.createSuccessResult(storageAccount);
            }
            catch (FormatException ex)
            {
                // FormatException and ArgumentException get the same message about account name
                // and key; any other exception falls through to the generic handler further down.
                return SuccessFailResult<CloudStorageAccount>.createFailResultAutoConcat("Invalid storage account information provided. Please confirm the AccountName and AccountKey are valid in the app.config file - then restart the application.",ex);
            }
            catch (ArgumentException ex)
            {
                return SuccessFailResult<CloudStorageAccount>.createFailResultAutoConcat("Invalid storage account information provided. Please confirm the AccountName and AccountKey are valid in the app.config file - then restart the application.", ex);
            }
            catch (Exception ex)
            {
                return SuccessFailResult<CloudStorageAccount>.createFailResultAutoConcat("Create account Error:",ex);
            }
        }


        public static SuccessFailResult<CloudTable> GetCloudTable(string pStorageConnectionString, string pTableName)
        {
            var lAccountResult = Common.CreateStorageAccountFromConnectionString(pStorageConnectionString);
            // Carries the account failure info over into a CloudTable result whose value is null.
            if (!lAccountResult.isSuccess) return lAccountResult.toSuccessFailResult((CloudTable)null);
            CloudTableClient tableClient = lAccountResult.mValue.CreateCloudTableClient(new TableClientConfiguration());
            // GetTableReference only builds a local reference and sends no request, so a missing
            // table shows up later, when the reference is first used.
            return SuccessFailResult<CloudTable>.createSuccessResult(tableClient.GetTableReference(pTableName));
        }


        /*
         * 创建表格
         */
        public static async Task<SuccessFailResult<CloudTable>> createTableAsync(string pStorageConnectionString, string pTableName)
        {
            var lAccountResult = Common.CreateStorageAccountFromConnectionString(pStorageConnectionString);
            if (!lAccountResult.isSuccess) return lAccountResult.toSuccessFailResult((CloudTable)null);
            CloudTableClient tableClient = lAccountResult.mValue.CreateCloudTableClient(new TableClientConfiguration());
            CloudTable table = tableClient.GetTableReference(pTableName);
            try
            {
                // CreateIfNotExistsAsync is true only when this call created the table; false
                // means it already existed, which is reported as a do-nothing result that still
                // carries the usable table.
                if (await table.CreateIfNotExistsAsync())
                {
                    return SuccessFailResult<CloudTable>.createSuccessResult(table);
                }
                else
                {
                    return SuccessFailResult<CloudTable>.createDoNothing(table, string.Empty);
                }
            }
            catch (Exception ex)
            {
                return SuccessFailResult<CloudTable>.createFailResultAutoConcat("Create table error", ex);
            }
        }

        public static async Task<YesNoResult> CheckTableExistAsync(string pStorageConnectionString, string pTableName, IProgress<string> pProgress, CancellationTokenSource pCTS)
        {
            var lAccountResult = CreateStorageAccountFromConnectionString(pStorageConnectionString);
            // A bad connection string gives Unknown rather than No, because existence was never
            // checked.
            if (!lAccountResult.isSuccess) return YesNoResult.createUnknown(lAccountResult.mInfo);
            CloudTableClient tableClient = lAccountResult.mValue.CreateCloudTableClient(new TableClientConfiguration());
            CloudTable table = tableClient.GetTableReference(pTableName);
            try
            {
                // pCTS must be non-null because its token is read here; the token lets the caller
                // cancel the request.
                if (await table.ExistsAsync(pCTS.Token))
                {
                    return YesNoResult.mYesResult;
                }
                else
                {
                    return YesNoResult.mNoResult;
                }
            }
            catch (Exception ex)
            {
                // Network, authorization or cancellation exceptions become Unknown with the
                // exception message, so No is returned only when the service answered.
                return YesNoResult.createUnknown(ex.Message);
            }
        }

    }
}
