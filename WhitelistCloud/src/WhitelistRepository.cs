/*
 * Stores and reads file records in a SQLite database whose path is given once to the constructor.
 * Every operation opens its own connection through DatabaseHelper and disposes it when the
 * operation ends. Records are found by hash plus size: Exists, IsBlocked, UpdateIfExists and
 * Remove all bind those two values, and UpdateIfExists calls Exists before it writes. Insert binds
 * every FileRecord field, LoadAll turns the rows back into FileRecord objects and ToDataTable
 * fills a DataTable. Each method catches only SQLiteException and logs it; all but Remove then
 * return false, 0 or null, so callers cannot tell an error from an empty or negative answer.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;

/// <summary>
/// Keeps only the database path, so no connection or cached data survives between calls and each
/// method sees the current contents of the file.
/// </summary>
class WhitelistRepository
{
    /// <summary>
    /// Passed to DatabaseHelper.GetConnection on every call; it is set once in the constructor and
    /// never changed.
    /// </summary>
    private readonly string databasePath;

    /// <summary>
    /// Does not touch the database, so a wrong path only shows up when the first method runs, in
    /// whatever way DatabaseHelper.GetConnection reacts to it.
    /// </summary>
    internal WhitelistRepository(string databasePath)
    {
        this.databasePath = databasePath;
    }

    /// <summary>
    /// Returns true when the query bound with the hash and size yields at least one row, and any
    /// number of matching rows counts the same. A SQLiteException is logged and reported as false,
    /// which is the same answer as no match.
    /// </summary>
    internal bool Exists(string fileHash, long fileSize)
    {
        bool result = false;
        try
        {
            // The using blocks dispose the command and the connection even when the catch below
            // runs.
            using (SQLiteConnection connection = DatabaseHelper.GetConnection(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    // The command text comes from StringTable.uk entries formatted with the
                    // invariant culture, so it does not depend on the thread culture; the key
                    // values travel as parameters, not in the text.
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 8), StringTable.uk("", 2), StringTable.uk("", 3), StringTable.uk("", 8));
                    // The hash is bound as a string and the size as a 64-bit integer, which keeps
                    // the caller's values out of the command text.
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 8), fileHash);
                    DatabaseHelper.SetInt64TypeCommandParameters(command, StringTable.uk("", 1), fileSize);
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        // Read moves to the first row and returns false on an empty result, so its
                        // return value is the whole answer.
                        result = reader.Read();
                    }
                }
            }
        }
        catch (SQLiteException exception)
        {
            // The log line is a prefix, the exception message, a separator and the stack trace;
            // the exception is not rethrown.
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 0) + exception.Message + StringTable.uk("", 2) + exception.StackTrace);
            result = false;
        }
        return result;
    }

    /// <summary>
    /// Adds one row for the record and returns true only when ExecuteNonQuery reports exactly one
    /// affected row. Zero or several affected rows give false, as does a logged SQLiteException.
    /// Exceptions of other types are not caught and reach the caller.
    /// </summary>
    internal bool Insert(FileRecord record)
    {
        bool result = false;
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.GetConnection(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    // The format string is filled with twenty-two entries in array order. A
                    // placeholder index beyond that array throws FormatException, which the
                    // SQLiteException catch does not handle.
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 3), new object[]
                    {
                        StringTable.uk("", 1),
                        StringTable.uk("", 0),
                        StringTable.uk("", 8),
                        StringTable.uk("", 2),
                        StringTable.uk("", 0),
                        StringTable.uk("", 0),
                        StringTable.uk("", 2),
                        StringTable.uk("", 2),
                        StringTable.uk("", 5),
                        StringTable.uk("", 1),
                        StringTable.uk("", 6),
                        StringTable.uk("", 5),
                        StringTable.uk("", 3),
                        StringTable.uk("", 4),
                        StringTable.uk("", 0),
                        StringTable.uk("", 0),
                        StringTable.uk("", 7),
                        StringTable.uk("", 8),
                        StringTable.uk("", 8),
                        StringTable.uk("", 3),
                        StringTable.uk("", 0),
                        StringTable.uk("", 1)
                    });
                    // The row's timestamp is the local time of the insert, taken from DateTime.Now
                    // and not from the record.
                    DatabaseHelper.SetDateTimeTypeCommandParameters(command, StringTable.uk("", 2), DateTime.Now);
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 2), record.ValidFile());
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 4), record.TrustedFile());
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 2), record.SafeFile());
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 2), record.FileName());
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 0), record.FilePath());
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 8), record.FileHash());
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 6), record.FilePublisher());
                    // FileRecord holds the size as an unsigned value; it is cast to long because
                    // the helper binds a signed 64-bit integer.
                    DatabaseHelper.SetInt64TypeCommandParameters(command, StringTable.uk("", 0), (long)record.FileSize());
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 2), record.SmartScreenResult());
                    // The three probabilities and the composite are bound as doubles, and LoadAll
                    // reads them back with GetDouble.
                    DatabaseHelper.SetDoubleTypeCommandParameters(command, StringTable.uk("", 5), record.Algorithm1Probability());
                    DatabaseHelper.SetDoubleTypeCommandParameters(command, StringTable.uk("", 5), record.Algorithm2Probability());
                    DatabaseHelper.SetDoubleTypeCommandParameters(command, StringTable.uk("", 4), record.Algorithm3Probability());
                    DatabaseHelper.SetDoubleTypeCommandParameters(command, StringTable.uk("", 5), record.VoodooAiComposite());
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 8), record.User());
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 3), record.UserManuallyAllowed());
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 5), record.UserFalsePositive());
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 8), record.MachineID());
                    DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 4), record.ManualVerdict());
                    // The verdict date is bound as the record holds it; LoadAll puts
                    // default(DateTime) in its place when the column is null.
                    DatabaseHelper.SetDateTimeTypeCommandParameters(command, StringTable.uk("", 4), record.ManualVerdictDate());
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 8), record.MalwareAnalyst());
                    // ExecuteNonQuery returns the number of changed rows, and comparing it with 1
                    // turns that count into the success flag.
                    result = (command.ExecuteNonQuery() == 1);
                }
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 6) + exception.Message + StringTable.uk("", 2) + exception.StackTrace);
            result = false;
        }
        return result;
    }

    /// <summary>
    /// Counts rows by running a query and stepping through every returned row instead of reading a
    /// single count value, so its cost grows with the result size. Returns 0 both for an empty
    /// result and after a logged SQLiteException.
    /// </summary>
    internal int CountRows()
    {
        int result = 0;
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.GetConnection(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    // Six StringTable.uk entries fill the format string, and no parameter is bound
                    // for this query.
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 1), new object[]
                    {
                        StringTable.uk("", 4),
                        StringTable.uk("", 6),
                        StringTable.uk("", 3),
                        StringTable.uk("", 8),
                        StringTable.uk("", 1),
                        StringTable.uk("", 2)
                    });
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        // The empty loop only advances the reader, and each successful Read adds
                        // one step.
                        while (reader.Read())
                        {
                        }
                        // On the drained reader StepCount equals the rows read: three rows give
                        // three true Reads and a result of 3.
                        result = reader.StepCount;
                    }
                }
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 1) + exception.Message + StringTable.uk("", 7) + exception.StackTrace);
            result = 0;
        }
        return result;
    }

    /// <summary>
    /// Looks up the record by hash and size and answers from the first matching row only. It
    /// returns true when either of two integer columns equals 1, and false when neither does, when
    /// no row matches, or after a logged SQLiteException.
    /// </summary>
    internal bool IsBlocked(FileRecord record)
    {
        bool result = false;
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.GetConnection(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    // The format string takes three StringTable.uk entries; the hash and size are
                    // bound below as parameters.
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 2), StringTable.uk("", 0), StringTable.uk("", 7), StringTable.uk("", 6));
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 7), record.FileHash());
                    DatabaseHelper.SetInt64TypeCommandParameters(command, StringTable.uk("", 6), (long)record.FileSize());
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        // The loop body returns on its first pass in both branches, so later rows
                        // are never read.
                        while (reader.Read())
                        {
                            // The non-short-circuit | evaluates both GetInt32 calls every time.
                            // Column values 0 and 1 give true, and 0 and 0 give false.
                            if (reader.GetInt32(reader.GetOrdinal(StringTable.uk("", 7))) == 1 | reader.GetInt32(reader.GetOrdinal(StringTable.uk("", 2))) == 1)
                            {
                                result = true;
                                return result;
                            }
                            result = false;
                            return result;
                        }
                    }
                    // This line runs only when the first Read returned false, meaning no row
                    // matched.
                    result = false;
                }
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 2) + exception.Message + StringTable.uk("", 8) + exception.StackTrace);
            result = false;
        }
        return result;
    }
    
    /// <summary>
    /// Changes an existing row in place: it first asks Exists about the hash and size, then runs a
    /// command bound with the safe flag, the key and three user fields. It returns true only when
    /// exactly one row changed. A missing row gives false without any write, and a SQLiteException
    /// is logged and gives false.
    /// </summary>
    internal bool UpdateIfExists(FileRecord record)
    {
        bool result = false;
        try
        {
            // Exists opens and closes its own connection and handles its own SQLiteException by
            // returning false. A failed check therefore lands in the else branch, not in the catch
            // below.
            if (Exists(record.FileHash(), (long)record.FileSize()))
            {
                using (SQLiteConnection connection = DatabaseHelper.GetConnection(this.databasePath))
                {
                    using (SQLiteCommand command = new SQLiteCommand(connection))
                    {
                        // Seven StringTable.uk entries fill the format string, and the values are
                        // bound below as parameters.
                        command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 0), new object[]
                        {
                            StringTable.uk("", 3),
                            StringTable.uk("", 0),
                            StringTable.uk("", 6),
                            StringTable.uk("", 0),
                            StringTable.uk("", 3),
                            StringTable.uk("", 0),
                            StringTable.uk("", 3)
                        });
                        // Only SafeFile, User, UserManuallyAllowed and UserFalsePositive are sent
                        // as values together with the hash and size; the other record fields are
                        // not bound in this command.
                        DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 2), record.SafeFile());
                        DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 8), record.FileHash());
                        DatabaseHelper.SetInt64TypeCommandParameters(command, StringTable.uk("", 8), (long)record.FileSize());
                        DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 4), record.User());
                        DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 1), record.UserManuallyAllowed());
                        DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 4), record.UserFalsePositive());
                        // One affected row means success; zero or several affected rows give
                        // false.
                        result = (command.ExecuteNonQuery() == 1);
                    }
                }
            }
            else
            {
                result = false;
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 8) + exception.Message + StringTable.uk("", 3) + exception.StackTrace);
            result = false;
        }
        return result;
    }

    /// <summary>
    /// Reads every row into a new list of FileRecord objects and puts a default in place of each
    /// null column: the current time for the timestamp, 0 for numbers, an empty string for text and
    /// default(DateTime) for the verdict date. It returns an empty list when there are no rows and
    /// null after a logged SQLiteException, so callers must check for null.
    /// </summary>
    internal IList<FileRecord> LoadAll()
    {
        // These buffers are declared once but reset before each column check below, so a null in
        // one row never carries over the value from the previous row.
        int validFile = 0;
        int trustedFile = 0;
        int safeFile = 0;
        string fileName = string.Empty;
        string filePath = string.Empty;
        string fileHash = string.Empty;
        string filePublisher = string.Empty;
        long fileSize = 0L;
        int smartScreenResult = 0;
        double algorithm1Probability = 0.0;
        double algorithm2Probability = 0.0;
        double algorithm3Probability = 0.0;
        double voodooAiComposite = 0.0;
        string user = string.Empty;
        int userManuallyAllowed = 0;
        int userFalsePositive = 0;
        int machineId = 0;
        int manualVerdict = 0;
        DateTime manualVerdictDate = default(DateTime);
        IList<FileRecord> result;
        try
        {
            // The list is filled locally and only assigned to result after reading finishes, so an
            // exception during the read returns null and never a partial list.
            IList<FileRecord> list = new List<FileRecord>();
            using (SQLiteConnection connection = DatabaseHelper.GetConnection(this.databasePath))
            {
                using (SQLiteCommand sqlComm = new SQLiteCommand(connection))
                {
                    sqlComm.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 6), StringTable.uk("", 4));
                    using (SQLiteDataReader sqlReader = sqlComm.ExecuteReader())
                    {
                        while (sqlReader.Read())
                        {
                            // DateTime.Now is the fallback, so a row with a null timestamp is
                            // loaded with the time of loading.
                            DateTime timeStamp = DateTime.Now;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 6))))
                            {
                                // GetDateTime already yields a DateTime, and Convert.ToDateTime
                                // with a format provider returns that value unchanged.
                                timeStamp = Convert.ToDateTime(sqlReader.GetDateTime(sqlReader.GetOrdinal(StringTable.uk("", 0))), CultureInfo.InvariantCulture.DateTimeFormat);
                            }
                            validFile = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 4))))
                            {
                                validFile = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 6)));
                            }
                            trustedFile = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 1))))
                            {
                                trustedFile = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 6)));
                            }
                            safeFile = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 3))))
                            {
                                safeFile = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 4)));
                            }
                            // Text fields fall back to an empty string, so FileRecord gets
                            // non-null strings for the name, path, hash, publisher and user.
                            fileName = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 7))))
                            {
                                fileName = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            filePath = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 5))))
                            {
                                filePath = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 7)));
                            }
                            fileHash = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 1))))
                            {
                                fileHash = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            filePublisher = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 2))))
                            {
                                filePublisher = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 8)));
                            }
                            fileSize = 0L;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 5))))
                            {
                                // The size is read as a signed 64-bit value and cast to ulong when
                                // the FileRecord is built below.
                                fileSize = sqlReader.GetInt64(sqlReader.GetOrdinal(StringTable.uk("", 8)));
                            }
                            smartScreenResult = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 0))))
                            {
                                smartScreenResult = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 7)));
                            }
                            algorithm1Probability = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 6))))
                            {
                                algorithm1Probability = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 8))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            algorithm2Probability = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 7))))
                            {
                                algorithm2Probability = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 6))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            algorithm3Probability = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 8))))
                            {
                                algorithm3Probability = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 1))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            voodooAiComposite = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 8))))
                            {
                                voodooAiComposite = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 6))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            user = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 7))))
                            {
                                user = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            userManuallyAllowed = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 6))))
                            {
                                userManuallyAllowed = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 4)));
                            }
                            userFalsePositive = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 0))))
                            {
                                userFalsePositive = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            machineId = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 4))))
                            {
                                machineId = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 1)));
                            }
                            manualVerdict = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 3))))
                            {
                                manualVerdict = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            // default(DateTime) stands in for a missing verdict date, unlike the
                            // timestamp above, which falls back to the current time.
                            manualVerdictDate = default(DateTime);
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 2))))
                            {
                                manualVerdictDate = Convert.ToDateTime(sqlReader.GetDateTime(sqlReader.GetOrdinal(StringTable.uk("", 3))), CultureInfo.InvariantCulture.DateTimeFormat);
                            }
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 3))))
                            {
                                sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 5)));
                            }
                            // The arguments follow the constructor's positional order, so a new
                            // column means changing both the reads above and this call. The last
                            // argument comes from StringTable.uk, not from the row.
                            FileRecord item = new FileRecord(timeStamp, validFile, trustedFile, safeFile, fileName, filePath, fileHash, filePublisher, (ulong)fileSize, smartScreenResult, algorithm1Probability, algorithm2Probability, algorithm3Probability, voodooAiComposite, user, userManuallyAllowed, userFalsePositive, machineId, manualVerdict, manualVerdictDate, StringTable.uk("", 5));
                            list.Add(item);
                        }
                    }
                }
                // This is assigned inside the connection block, after the reader and the command
                // have been disposed.
                result = list;
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 6) + exception.Message + StringTable.uk("", 7) + exception.StackTrace);
            result = null;
        }
        return result;
    }
    

    /// <summary>
    /// Builds a DataTable with twenty-one predefined columns and lets SQLiteDataAdapter fill it
    /// with the query result; it returns null after a logged SQLiteException.
    /// </summary>
    internal DataTable ToDataTable()
    {
        DataTable result;
        try
        {
            using (DataTable dataTable = new DataTable())
            {
                // Only this first column is typed as DateTime; Columns.Add with only a name
                // creates a column of type string.
                dataTable.Columns.Add(StringTable.uk("", 4), typeof(DateTime));
                dataTable.Columns.Add(StringTable.uk("", 7));
                dataTable.Columns.Add(StringTable.uk("", 5));
                dataTable.Columns.Add(StringTable.uk("", 2));
                dataTable.Columns.Add(StringTable.uk("", 2));
                dataTable.Columns.Add(StringTable.uk("", 7));
                dataTable.Columns.Add(StringTable.uk("", 0));
                dataTable.Columns.Add(StringTable.uk("", 2));
                dataTable.Columns.Add(StringTable.uk("", 8));
                dataTable.Columns.Add(StringTable.uk("", 6));
                dataTable.Columns.Add(StringTable.uk("", 7));
                dataTable.Columns.Add(StringTable.uk("", 2));
                dataTable.Columns.Add(StringTable.uk("", 7));
                dataTable.Columns.Add(StringTable.uk("", 7));
                dataTable.Columns.Add(StringTable.uk("", 0));
                dataTable.Columns.Add(StringTable.uk("", 6));
                dataTable.Columns.Add(StringTable.uk("", 5));
                dataTable.Columns.Add(StringTable.uk("", 5));
                dataTable.Columns.Add(StringTable.uk("", 4));
                dataTable.Columns.Add(StringTable.uk("", 5));
                dataTable.Columns.Add(StringTable.uk("", 0));
                using (SQLiteConnection sqlConn = DatabaseHelper.GetConnection(this.databasePath))
                {
                    using (SQLiteCommand sqlComm = new SQLiteCommand(sqlConn))
                    {
                        // The format string takes one StringTable.uk entry, and nothing is bound
                        // as a parameter.
                        sqlComm.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 7), StringTable.uk("", 7));
                        using (SQLiteDataAdapter sqlAdapter = new SQLiteDataAdapter(sqlComm))
                        {
                            // Fill matches result columns to the existing columns by name and, by
                            // default, adds any result column that is not already present.
                            sqlAdapter.Fill(dataTable);
                        }
                    }
                    result = dataTable;
                }
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 6) + exception.Message + StringTable.uk("", 0) + exception.StackTrace);
            result = null;
        }
        return result;
    }

    /// <summary>
    /// Runs a non-query command bound with the record's hash and size. A SQLiteException is logged
    /// and swallowed, so the caller gets no signal of success or failure.
    /// </summary>
    internal void Remove(FileRecord record)
    {
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.GetConnection(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 5), StringTable.uk("", 2), StringTable.uk("", 5), StringTable.uk("", 6));
                    DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 3), record.FileHash());
                    DatabaseHelper.SetInt64TypeCommandParameters(command, StringTable.uk("", 1), (long)record.FileSize());
                    // The affected-row count is discarded, so zero, one or several changed rows
                    // all look the same to the caller.
                    command.ExecuteNonQuery();
                }
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 2) + exception.Message + StringTable.uk("", 0) + exception.StackTrace);
        }
    }

    /// <summary>
    /// Built once when the class is first initialized, by formatting one StringTable.uk entry with
    /// twenty-two more. A format error here would surface as a TypeInitializationException on first
    /// use of the class.
    /// </summary>
    internal static readonly string SchemaSql = string.Format(CultureInfo.InvariantCulture,StringTable.uk("", 3),new object[]{StringTable.uk("", 5),StringTable.uk("", 3),StringTable.uk("", 5),StringTable.uk("", 1),StringTable.uk("", 0),StringTable.uk("", 5),StringTable.uk("", 6),StringTable.uk("", 8),StringTable.uk("", 4),StringTable.uk("", 4),StringTable.uk("", 2),StringTable.uk("", 5),StringTable.uk("", 7),StringTable.uk("", 8),StringTable.uk("", 0),StringTable.uk("", 1),StringTable.uk("", 6),StringTable.uk("", 6),StringTable.uk("", 0),StringTable.uk("", 8),StringTable.uk("", 2),StringTable.uk("", 5)});
}
