/*
 * Stores whitelist items in one SQLite table through the shared Storage helper, which supplies the
 * table and column names, opens connections and binds typed parameters. Each public method opens
 * its own connection from the stored database path and runs a single statement built with
 * invariant-culture formatting. Lookups, updates and deletes identify a row by file hash together
 * with file size, while the table's primary key is the hash alone. SQLite errors are logged and
 * turned into false, null or a silent return instead of being thrown to the caller.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;

namespace WhitelistCloudService
{
    /// <summary>
    /// The table must exist before the other methods are of use: against a database without it,
    /// each query raises a SQLiteException, which is logged and turned into a failure result.
    /// </summary>
    public class WhitelistStorage
    {
        #pragma warning disable format
        /// <summary>
        /// DDL for the item table, with the 21 columns in the order of the argument list.
        /// Placeholder {1}, the file hash column, is the primary key, so the table holds at most
        /// one row per hash even when the stored sizes differ. The column types are VARCHAR,
        /// INTEGER, REAL and DATETIME, and the read and write helpers below follow them.
        /// </summary>
        public static readonly string CreateTable = string.Format
        (
            CultureInfo.InvariantCulture, 
            @"CREATE TABLE {0} " +
            @"( " +
            @"{1} VARCHAR PRIMARY KEY, {2} VARCHAR, {3} VARCHAR, {4} VARCHAR, {5} DATETIME, " +
            @"{6} INTEGER, {7} INTEGER, {8} DATETIME, {9} INTEGER, {10} INTEGER, " +
            @"{11} INTEGER, {12} REAL, {13} REAL, {14} REAL, {15} REAL, {16} VARCHAR, {17} INTEGER, " +
            @"{18} INTEGER, {19} INTEGER, {20} INTEGER, {21} VARCHAR " +
            @");",
            Storage.ItemTableName, 
            Storage.ItemTableFileHashColumn, 
            Storage.ItemTableFileNameColumn, 
            Storage.ItemTableFilePathColumn, 
            Storage.ItemTablePublisherColumn,
            Storage.ItemTableManualVerdictDateColumn, 
            Storage.ItemTableFileSizeColumn,
            Storage.ItemTableSmartScreenResultColumn,
            Storage.ItemTableCreationTimeColumn,
            Storage.ItemTableManualVerdictColumn,
            Storage.ItemTableValidColumn,
            Storage.ItemTableTrustedColumn,
            Storage.ItemTableAlgorithm1ProbabilityColumn,
            Storage.ItemTableAlgorithm2ProbabilityColumn,
            Storage.ItemTableAlgorithm3ProbabilityColumn,
            Storage.ItemTableVoodooAiCompositeColumn,
            Storage.ItemTableUserColumn,
            Storage.ItemTableUserManuallyAllowedColumn, 
            Storage.ItemTableUserFalsePositiveColumn, 
            Storage.ItemTableMachineIdColumn, 
            Storage.ItemTableManualVerdictSafeFileColumn, 
            Storage.ItemTableMalwareAnalystColumn
        );
        #pragma warning restore format

        /// <summary>
        /// Handed to Storage.GetConnection on every call, so no connection is kept between calls.
        /// </summary>
        private readonly string _databasePath;

        /// <summary>
        /// Stores the path without opening or checking the file, so a bad path only shows up when
        /// the first query fails.
        /// </summary>
        public WhitelistStorage(string DatabaseFilePath)
        {
            _databasePath = DatabaseFilePath;
        }

        /// <summary>
        /// Matches on hash alone, unlike DoesWhitelistItemExist, so any row with this hash counts
        /// whatever its size. Returns false both when no row matches and when the query raises a
        /// SQLiteException, so callers cannot tell the two cases apart.
        /// </summary>
        public bool DoesProcessHashExist(string processHash)
        {
            var valueConfirmed = false;
            #pragma warning disable format
            try
            {
                using (var connection = Storage.GetConnection(_databasePath))
                {
                    using (var command = new SQLiteCommand(connection))
                    {
                        // The placeholder reuses the column name, the same name handed to the
                        // parameter helper below, so the hash is bound as a parameter and not
                        // spliced into the SQL text.
                        command.CommandText =
                            string.Format(CultureInfo.InvariantCulture, @"SELECT 1 FROM {0} WHERE {1}=@{2};",
                                Storage.ItemTableName, Storage.ItemTableFileHashColumn, Storage.ItemTableFileHashColumn);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableFileHashColumn, processHash);

                        using (var readerInfo = command.ExecuteReader())
                        {
                            // SELECT 1 fetches no column data. Read returns true only if at least
                            // one row came back, which is all this method reports.
                            valueConfirmed = readerInfo.Read();
                        }
                    }
                }
            }
            catch (SQLiteException e)
            {
                // The exception is logged with its stack trace and swallowed, and the method then
                // reports the hash as absent.
                DeveloperLog.LogError("Storage: SQL Exception - " + e.Message + "\n" + e.StackTrace);
                valueConfirmed = false;
            }
            #pragma warning restore format

            return valueConfirmed;
        }

        /// <summary>
        /// Requires both hash and size to match. With a stored row for hash H and size 100, an item
        /// with hash H and size 200 yields false, even though AddWhitelistItem would overwrite that
        /// row because the hash is the primary key.
        /// </summary>
        public bool DoesWhitelistItemExist(WhitelistItem item)
        {
            var itemConfirmed = false;
            #pragma warning disable format
            try
            {
                using (var connection = Storage.GetConnection(_databasePath))
                {
                    using (var command = new SQLiteCommand(connection))
                    {
                        command.CommandText =
                            string.Format(CultureInfo.InvariantCulture, @"SELECT 1 FROM {0} WHERE {1}=@{2} AND {3}=@{4};",
                                Storage.ItemTableName, 
                                Storage.ItemTableFileHashColumn, Storage.ItemTableFileHashColumn,
                                Storage.ItemTableFileSizeColumn, Storage.ItemTableFileSizeColumn);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableFileHashColumn, item.FileHash);
                        // FileSize is unsigned. In the default unchecked context the cast to long
                        // keeps the bit pattern, so a size above long.MaxValue is stored as a
                        // negative number, and GetAllWhitelistItems casts it back to the same
                        // ulong.
                        Storage.SetInt64TypeCommandParameters(command, Storage.ItemTableFileSizeColumn, (long)item.FileSize);

                        using (var readerInfo = command.ExecuteReader())
                        {
                            itemConfirmed = readerInfo.Read();
                        }
                    }
                }
            }
            catch (SQLiteException e)
            {
                DeveloperLog.LogError("Storage: SQL Exception - " + e.Message + "\n" + e.StackTrace);
                itemConfirmed = false;
            }
            #pragma warning restore format

            return itemConfirmed;
        }

        #pragma warning disable format
        /// <summary>
        /// Inserts the item or, through REPLACE, overwrites any row with the same file hash,
        /// writing all 21 columns. The creation time comes from the clock at save time, not from
        /// the item, so re-adding an existing hash resets it.
        /// </summary>
        public bool AddWhitelistItem(WhitelistItem item)
        {
            var addSuccess = false;
            
            try
            {
                using (var connection = Storage.GetConnection(_databasePath))
                {
                    using (var command = new SQLiteCommand(connection))
                    {
                        // Indexes {1} to {21} appear twice: once as the column list and once as
                        // @-prefixed parameter names. This keeps each column and its parameter
                        // paired. Adding a column means adding one format argument, one
                        // placeholder pair and one parameter call.
                        command.CommandText =
                        string.Format(CultureInfo.InvariantCulture, @"REPLACE INTO {0} ({1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15}, {16}, {17}, {18}, {19}, {20}, {21}) VALUES (@{1}, @{2}, @{3}, @{4}, @{5}, @{6}, @{7}, @{8}, @{9}, @{10}, @{11}, @{12}, @{13}, @{14}, @{15}, @{16}, @{17}, @{18}, @{19}, @{20}, @{21})",
                                Storage.ItemTableName,                       Storage.ItemTableFileHashColumn,                Storage.ItemTableFileNameColumn,                Storage.ItemTableFilePathColumn,
                                Storage.ItemTablePublisherColumn,            Storage.ItemTableManualVerdictDateColumn,       Storage.ItemTableFileSizeColumn,                Storage.ItemTableSmartScreenResultColumn,       
                                Storage.ItemTableCreationTimeColumn,         Storage.ItemTableManualVerdictColumn,           Storage.ItemTableValidColumn,                   Storage.ItemTableTrustedColumn, 
                                Storage.ItemTableAlgorithm1ProbabilityColumn, Storage.ItemTableAlgorithm2ProbabilityColumn,  Storage.ItemTableAlgorithm3ProbabilityColumn,      Storage.ItemTableVoodooAiCompositeColumn, 
                                Storage.ItemTableUserColumn,    Storage.ItemTableUserManuallyAllowedColumn,    Storage.ItemTableUserFalsePositiveColumn,    Storage.ItemTableMachineIdColumn, 
                                Storage.ItemTableManualVerdictSafeFileColumn, Storage.ItemTableMalwareAnalystColumn);


                        // DateTime.Now is local time, so stored creation times depend on the
                        // host's time zone.
                        Storage.SetDateTimeTypeCommandParameters(command, Storage.ItemTableCreationTimeColumn, DateTime.Now);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableFileHashColumn, item.FileHash);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableFileNameColumn, item.FileName);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableFilePathColumn, item.FilePath);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTablePublisherColumn, item.FilePublisher);
                        Storage.SetInt64TypeCommandParameters(command, Storage.ItemTableFileSizeColumn, (long)item.FileSize);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableSmartScreenResultColumn, item.SmartScreenResult);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableValidColumn, item.ValidFile);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableTrustedColumn, item.TrustedFile);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableManualVerdictSafeFileColumn, item.SafeFile);
                        Storage.SetDoubleTypeCommandParameters(command, Storage.ItemTableAlgorithm1ProbabilityColumn, item.Algorithm1Probability);
                        Storage.SetDoubleTypeCommandParameters(command, Storage.ItemTableAlgorithm2ProbabilityColumn, item.Algorithm2Probability);
                        Storage.SetDoubleTypeCommandParameters(command, Storage.ItemTableAlgorithm3ProbabilityColumn, item.Algorithm3Probability);
                        Storage.SetDoubleTypeCommandParameters(command, Storage.ItemTableVoodooAiCompositeColumn, item.VoodooAiComposite);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableUserColumn, item.User);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableUserManuallyAllowedColumn, item.UserManuallyAllowed);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableUserFalsePositiveColumn, item.UserFalsePositive);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableMachineIdColumn, item.MachineID);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableManualVerdictColumn, item.ManualVerdict);
                        Storage.SetDateTimeTypeCommandParameters(command, Storage.ItemTableManualVerdictDateColumn, item.ManualVerdictDate);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableMalwareAnalystColumn, item.MalwareAnalyst);
                        // Success means that exactly one row is reported as changed. SQLite does
                        // not count the row removed by REPLACE's conflict resolution, so
                        // overwriting an existing hash still reports 1.
                        addSuccess = command.ExecuteNonQuery() == 1;
                    }
                }
            }
            catch (SQLiteException sqlex)
            {
                DeveloperLog.LogError("Storage: SQL Exception - " + sqlex.Message + "\n" + sqlex.StackTrace);
                addSuccess = false;
            }

            return addSuccess;
        }

        /// <summary>
        /// Writes only the safe-file flag, user, manually-allowed and false-positive fields of the
        /// row that matches both hash and size. The verdict, dates, analyst and scores stay as
        /// stored.
        /// </summary>
        public bool UpdateManualVerdict(WhitelistItem item)
        {
            var updated = false;

            try
            {
                using (var connection = Storage.GetConnection(_databasePath))
                {
                    using (var command = new SQLiteCommand(connection))
                    {
                        // The SET list uses indexes 1, 4, 5 and 6, and the WHERE clause uses 2 and
                        // 3. Each index refers to its position in the argument list that follows,
                        // so reordering the arguments silently changes which columns are written
                        // or matched.
                        command.CommandText =
                        string.Format(CultureInfo.InvariantCulture, @"UPDATE {0} SET {1}=@{1}, {4}=@{4}, {5}=@{5}, {6}=@{6} " +
                        @"WHERE {2}=@{2} AND {3}=@{3}",
                                Storage.ItemTableName,                       Storage.ItemTableManualVerdictSafeFileColumn,
                                Storage.ItemTableFileHashColumn,
                                Storage.ItemTableFileSizeColumn,
                                Storage.ItemTableUserColumn,
                                Storage.ItemTableUserManuallyAllowedColumn,
                                Storage.ItemTableUserFalsePositiveColumn
                            );

                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableManualVerdictSafeFileColumn, item.SafeFile);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableFileHashColumn, item.FileHash);
                        Storage.SetInt64TypeCommandParameters(command, Storage.ItemTableFileSizeColumn, (long)item.FileSize);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableUserColumn, item.User);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableUserManuallyAllowedColumn, item.UserManuallyAllowed);
                        Storage.SetIntTypeCommandParameters(command, Storage.ItemTableUserFalsePositiveColumn, item.UserFalsePositive);
                        // The hash is the primary key, so at most one row can match: the count is
                        // 1 on a hit and 0 when no row has this hash-and-size pair, which yields
                        // false.
                        updated = command.ExecuteNonQuery() == 1;
                    }
                }
            }
            catch (SQLiteException sqlex)
            {
                DeveloperLog.LogError("Storage: SQL Exception - " + sqlex.Message + "\n" + sqlex.StackTrace);
                updated = false;
            }

            return updated;
        }

        /// <summary>
        /// Reads every row into a WhitelistItem and replaces each NULL column with a fallback: 0
        /// for numbers, an empty string for text, and either the current time or DateTime's default
        /// for dates. Returns an empty list for an empty table but null after a SQLiteException, so
        /// callers must check for null. Other exception types, such as a cast failure on an
        /// unexpectedly typed column, are not caught here.
        /// </summary>
        public IList<WhitelistItem> GetAllWhitelistItems()
        {
            IList<WhitelistItem> items = null;

            try
            {
                // The list is created inside the try so that the catch can replace it with null,
                // which discards any rows read before the error.
                items = new List<WhitelistItem>();

                using (var connection = Storage.GetConnection(_databasePath))
                {
                    using (var command = new SQLiteCommand(connection))
                    {
                        // SELECT {0}.* returns every column, and the loop below finds each one by
                        // name with GetOrdinal, so the code does not depend on column order.
                        command.CommandText = string.Format(CultureInfo.InvariantCulture, @"SELECT {0}.* FROM {0}", Storage.ItemTableName);

                        using (var readerInfo = command.ExecuteReader())
                        {
                            while (readerInfo.Read())
                            {
                                // The time of reading is used when the manual verdict date column
                                // is NULL.
                                DateTime itemAddedDate = DateTime.Now;

                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableManualVerdictDateColumn)))
                                    itemAddedDate = Convert.ToDateTime(readerInfo.GetDateTime(readerInfo.GetOrdinal(Storage.ItemTableManualVerdictDateColumn)), DateTimeFormatInfo.InvariantInfo);

                                int smartscreenResult = 0;
                                // A NULL integer column becomes 0, which cannot be told apart from
                                // a stored 0.
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableSmartScreenResultColumn)))
                                    smartscreenResult = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableSmartScreenResultColumn));

                                int userManaulAllow = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableUserManuallyAllowedColumn)))
                                    userManaulAllow = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableUserManuallyAllowedColumn));

                                int userFP = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableUserFalsePositiveColumn)))
                                    userFP = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableUserFalsePositiveColumn));

                                // SQLite allows NULL in a primary key that is not INTEGER, so the
                                // hash column is checked for NULL like the others.
                                string fileHash = string.Empty;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableFileHashColumn)))
                                    fileHash = readerInfo.GetString(readerInfo.GetOrdinal(Storage.ItemTableFileHashColumn));

                                string fileName = string.Empty;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableFileNameColumn)))
                                    fileName = readerInfo.GetString(readerInfo.GetOrdinal(Storage.ItemTableFileNameColumn));

                                string filePath = string.Empty;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableFilePathColumn)))
                                    filePath = readerInfo.GetString(readerInfo.GetOrdinal(Storage.ItemTableFilePathColumn));

                                string filePublisher = string.Empty;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTablePublisherColumn)))
                                    filePublisher = readerInfo.GetString(readerInfo.GetOrdinal(Storage.ItemTablePublisherColumn));

                                // Read as signed 64-bit to match how sizes are written. It is cast
                                // to ulong when the item is built.
                                long fileSize = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableFileSizeColumn)))
                                    fileSize = readerInfo.GetInt64(readerInfo.GetOrdinal(Storage.ItemTableFileSizeColumn));

                                int validFile = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableValidColumn)))
                                    validFile = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableValidColumn));

                                int trustedFile = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableTrustedColumn)))
                                    trustedFile = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableTrustedColumn));

                                // The value is already a double, so the conversion returns it
                                // unchanged and the invariant format info has no effect.
                                double composite = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableVoodooAiCompositeColumn)))
                                    composite = Convert.ToDouble(readerInfo.GetDouble(readerInfo.GetOrdinal(Storage.ItemTableVoodooAiCompositeColumn)), NumberFormatInfo.InvariantInfo);

                                double alg1 = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableAlgorithm1ProbabilityColumn)))
                                    alg1 = Convert.ToDouble(readerInfo.GetDouble(readerInfo.GetOrdinal(Storage.ItemTableAlgorithm1ProbabilityColumn)), NumberFormatInfo.InvariantInfo);

                                double alg2 = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableAlgorithm2ProbabilityColumn)))
                                    alg2 = Convert.ToDouble(readerInfo.GetDouble(readerInfo.GetOrdinal(Storage.ItemTableAlgorithm2ProbabilityColumn)), NumberFormatInfo.InvariantInfo);

                                double alg3 = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableAlgorithm3ProbabilityColumn)))
                                    alg3 = Convert.ToDouble(readerInfo.GetDouble(readerInfo.GetOrdinal(Storage.ItemTableAlgorithm3ProbabilityColumn)), NumberFormatInfo.InvariantInfo);                                

                                string user = string.Empty;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableUserColumn)))
                                    user = readerInfo.GetString(readerInfo.GetOrdinal(Storage.ItemTableUserColumn));

                                int manualVerdict = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableManualVerdictColumn)))
                                    manualVerdict = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableManualVerdictColumn));

                                int machineId = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableMachineIdColumn)))
                                    machineId = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableMachineIdColumn));

                                int safeFile = 0;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableSafeFileColumn)))
                                    safeFile = readerInfo.GetInt32(readerInfo.GetOrdinal(Storage.ItemTableSafeFileColumn));

                                // Read from the same column as itemAddedDate, but a NULL here
                                // becomes DateTime's default value instead of the current time.
                                DateTime manualVerdictDate = new DateTime();
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableManualVerdictDateColumn)))
                                    manualVerdictDate = Convert.ToDateTime(readerInfo.GetDateTime(readerInfo.GetOrdinal(Storage.ItemTableManualVerdictDateColumn)), DateTimeFormatInfo.InvariantInfo);

                                string malwareAnalyst = string.Empty;
                                if (!readerInfo.IsDBNull(readerInfo.GetOrdinal(Storage.ItemTableMalwareAnalystColumn)))
                                    malwareAnalyst = readerInfo.GetString(readerInfo.GetOrdinal(Storage.ItemTableMalwareAnalystColumn));

                                // The argument order must match the WhitelistItem constructor,
                                // which differs from the table's column order. The fileSize cast
                                // back to ulong undoes the signed cast used on write.
                                items.Add(new WhitelistItem(itemAddedDate, validFile, trustedFile, safeFile, fileName, filePath, fileHash, filePublisher,
                                        (ulong)fileSize, smartscreenResult, alg1, alg2, alg3, composite, user, userManaulAllow, userFP, machineId,
                                        manualVerdict, manualVerdictDate, malwareAnalyst));
                            }
                        }
                    }
                }
            }
            catch (SQLiteException sqlex)
            {
                DeveloperLog.LogError("Storage: SQL Exception - " + sqlex.Message + "\n" + sqlex.StackTrace);
                items = null;
            }

            return items;
        }

        /// <summary>
        /// Returns the whole table as a DataTable, with the columns declared before Fill so their
        /// names and order are fixed. Returns null after a SQLiteException.
        /// </summary>
        public DataTable GetAllWhitelistItemsTable()
        {
            DataTable items = null;

            try
            {
                using (var table = new DataTable())
                {
                    // Only the date column gets an explicit DateTime type. Columns added by name
                    // alone default to string, so numeric fields are held as text in the result.
                    table.Columns.Add(Storage.ItemTableManualVerdictDateColumn, typeof(DateTime));
                    table.Columns.Add(Storage.ItemTableFileHashColumn);
                    table.Columns.Add(Storage.ItemTableFileNameColumn);
                    table.Columns.Add(Storage.ItemTableFilePathColumn);
                    table.Columns.Add(Storage.ItemTablePublisherColumn);
                    table.Columns.Add(Storage.ItemTableFileSizeColumn);
                    table.Columns.Add(Storage.ItemTableSmartScreenResultColumn);
                    table.Columns.Add(Storage.ItemTableCreationTimeColumn);
                    table.Columns.Add(Storage.ItemTableManualVerdictColumn);
                    table.Columns.Add(Storage.ItemTableValidColumn);
                    table.Columns.Add(Storage.ItemTableTrustedColumn);
                    table.Columns.Add(Storage.ItemTableAlgorithm1ProbabilityColumn);
                    table.Columns.Add(Storage.ItemTableAlgorithm2ProbabilityColumn);
                    table.Columns.Add(Storage.ItemTableAlgorithm3ProbabilityColumn);
                    table.Columns.Add(Storage.ItemTableVoodooAiCompositeColumn);
                    table.Columns.Add(Storage.ItemTableUserColumn);
                    table.Columns.Add(Storage.ItemTableUserManuallyAllowedColumn);
                    table.Columns.Add(Storage.ItemTableUserFalsePositiveColumn);
                    table.Columns.Add(Storage.ItemTableMachineIdColumn);
                    table.Columns.Add(Storage.ItemTableManualVerdictSafeFileColumn);
                    table.Columns.Add(Storage.ItemTableMalwareAnalystColumn);

                    using (var connection = Storage.GetConnection(_databasePath))
                    {
                        using (var command = new SQLiteCommand(connection))
                        {
                            command.CommandText =
                                string.Format(CultureInfo.InvariantCulture, @"SELECT {0}.* FROM {0}", Storage.ItemTableName);

                            using (var dataAdapter = new SQLiteDataAdapter(command))
                            {
                                // Fill matches result columns to the declared ones by name. Under
                                // the adapter's default missing-schema action, it appends any
                                // result column that was not declared above.
                                dataAdapter.Fill(table);
                            }
                        }
                        // Assigned only after Fill returns, so a failure during the query leaves
                        // the result null.
                        items = table;
                    }
                }
            }
            catch (SQLiteException sqlex)
            {
                DeveloperLog.LogError("Storage: SQL Exception - " + sqlex.Message + "\n" + sqlex.StackTrace);
                items = null;
            }

            return items;
        }

        /// <summary>
        /// Deletes the row with the given hash and size, and does nothing if none matches. The
        /// caller gets no sign of whether a row was removed or whether a SQLiteException was
        /// logged.
        /// </summary>
        public void RemoveWhitelistItem(WhitelistItem item)
        {
            try
            {
                using (var connection = Storage.GetConnection(_databasePath))
                {
                    using (var command = new SQLiteCommand(connection))
                    {
                        command.CommandText =
                            string.Format(CultureInfo.InvariantCulture, @"DELETE FROM {0} WHERE {1}=@{2} AND {3}=@{4}",
                                Storage.ItemTableName, Storage.ItemTableFileHashColumn, Storage.ItemTableFileHashColumn,
                                Storage.ItemTableFileSizeColumn, Storage.ItemTableFileSizeColumn);
                        Storage.SetStringTypeCommandParameters(command, Storage.ItemTableFileHashColumn, item.FileHash);
                        Storage.SetInt64TypeCommandParameters(command, Storage.ItemTableFileSizeColumn, (long)item.FileSize);
                        // The affected-row count is discarded, so a miss and a hit look the same
                        // to the caller.
                        command.ExecuteNonQuery();
                    }
                }
            }
            catch (SQLiteException sqlex)
            {
                DeveloperLog.LogError("Error deleting from Whitelist: " + sqlex.Message + "\n" + sqlex.StackTrace);
            }            
        }
        #pragma warning restore format
    }
}
