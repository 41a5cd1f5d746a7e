using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;

class WhitelistRepository
{
    private readonly string databasePath;

    internal WhitelistRepository(string databasePath)
    {
        this.databasePath = databasePath;
    }

    internal bool Exists(string fileName, long fileSize)
    {
        bool result = false;
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.dj(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 8), StringTable.uk("", 2), StringTable.uk("", 3), StringTable.uk("", 8));
                    DatabaseHelper.dg(command, StringTable.uk("", 8), fileName);
                    DatabaseHelper.dg(command, StringTable.uk("", 1), fileSize);
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        result = reader.Read();
                    }
                }
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 0) + exception.Message + StringTable.uk("", 2) + exception.StackTrace);
            result = false;
        }
        return result;
    }

    internal bool Insert(FileRecord record)
    {
        bool result = false;
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.dj(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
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
                    DatabaseHelper.dg(command, StringTable.uk("", 2), DateTime.Now);
                    DatabaseHelper.dg(command, StringTable.uk("", 2), record.ValidFile());
                    DatabaseHelper.dg(command, StringTable.uk("", 4), record.TrustedFile());
                    DatabaseHelper.dg(command, StringTable.uk("", 2), record.SafeFile());
                    DatabaseHelper.dg(command, StringTable.uk("", 2), record.FileName());
                    DatabaseHelper.dg(command, StringTable.uk("", 0), record.FilePath());
                    DatabaseHelper.dg(command, StringTable.uk("", 8), record.FileHash());
                    DatabaseHelper.dg(command, StringTable.uk("", 6), record.FilePublisher());
                    DatabaseHelper.dg(command, StringTable.uk("", 0), (long)record.FileSize());
                    DatabaseHelper.dg(command, StringTable.uk("", 2), record.SmartScreenResult());
                    DatabaseHelper.dg(command, StringTable.uk("", 5), record.Algorithm1Probability());
                    DatabaseHelper.dg(command, StringTable.uk("", 5), record.Algorithm2Probability());
                    DatabaseHelper.dg(command, StringTable.uk("", 4), record.Algorithm3Probability());
                    DatabaseHelper.dg(command, StringTable.uk("", 5), record.VoodooAiComposite());
                    DatabaseHelper.dg(command, StringTable.uk("", 8), record.User());
                    DatabaseHelper.dg(command, StringTable.uk("", 3), record.UserManuallyAllowed());
                    DatabaseHelper.dg(command, StringTable.uk("", 5), record.UserFalsePositive());
                    DatabaseHelper.dg(command, StringTable.uk("", 8), record.MachineID());
                    DatabaseHelper.dg(command, StringTable.uk("", 4), record.ManualVerdict());
                    DatabaseHelper.dg(command, StringTable.uk("", 4), record.ManualVerdictDate());
                    DatabaseHelper.dg(command, StringTable.uk("", 8), record.MalwareAnalyst());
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

    internal int CountRows()
    {
        int result = 0;
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.dj(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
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
                        while (reader.Read())
                        {
                        }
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

    internal bool IsBlocked(FileRecord record)
    {
        bool result = false;
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.dj(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 2), StringTable.uk("", 0), StringTable.uk("", 7), StringTable.uk("", 6));
                    DatabaseHelper.dg(command, StringTable.uk("", 7), record.FileHash());
                    DatabaseHelper.dg(command, StringTable.uk("", 6), (long)record.FileSize());
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            if (reader.GetInt32(reader.GetOrdinal(StringTable.uk("", 7))) == 1 | reader.GetInt32(reader.GetOrdinal(StringTable.uk("", 2))) == 1)
                            {
                                result = true;
                                return result;
                            }
                            result = false;
                            return result;
                        }
                    }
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
    
    internal bool UpdateIfExists(FileRecord record)
    {
        bool result = false;
        try
        {
            if (Exists(record.FileHash(), (long)record.FileSize()))
            {
                using (SQLiteConnection connection = DatabaseHelper.dj(this.databasePath))
                {
                    using (SQLiteCommand command = new SQLiteCommand(connection))
                    {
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
                        DatabaseHelper.dg(command, StringTable.uk("", 2), record.SafeFile());
                        DatabaseHelper.dg(command, StringTable.uk("", 8), record.FileHash());
                        DatabaseHelper.dg(command, StringTable.uk("", 8), (long)record.FileSize());
                        DatabaseHelper.dg(command, StringTable.uk("", 4), record.User());
                        DatabaseHelper.dg(command, StringTable.uk("", 1), record.UserManuallyAllowed());
                        DatabaseHelper.dg(command, StringTable.uk("", 4), record.UserFalsePositive());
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

    internal IList<FileRecord> LoadAll()
    {
        int int1 = 0;
        int int2 = 0;
        int int3 = 0;
        string string1 = string.Empty;
        string string2 = string.Empty;
        string string3 = string.Empty;
        string string4 = string.Empty;
        long size = 0L;
        int int4 = 0;
        double double1 = 0.0;
        double double2 = 0.0;
        double double3 = 0.0;
        double double4 = 0.0;
        string string5 = string.Empty;
        int int5 = 0;
        int int6 = 0;
        int int7 = 0;
        int int8 = 0;
        DateTime dateTime = default(DateTime);
        IList<FileRecord> result;
        try
        {
            IList<FileRecord> list = new List<FileRecord>();
            using (SQLiteConnection connection = DatabaseHelper.dj(this.databasePath))
            {
                using (SQLiteCommand sqlComm = new SQLiteCommand(connection))
                {
                    sqlComm.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 6), StringTable.uk("", 4));
                    using (SQLiteDataReader sqlReader = sqlComm.ExecuteReader())
                    {
                        while (sqlReader.Read())
                        {
                            DateTime dateTime2 = DateTime.Now;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 6))))
                            {
                                dateTime2 = Convert.ToDateTime(sqlReader.GetDateTime(sqlReader.GetOrdinal(StringTable.uk("", 0))), CultureInfo.InvariantCulture.DateTimeFormat);
                            }
                            int1 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 4))))
                            {
                                int1 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 6)));
                            }
                            int2 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 1))))
                            {
                                int2 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 6)));
                            }
                            int3 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 3))))
                            {
                                int3 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 4)));
                            }
                            string1 = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 7))))
                            {
                                string1 = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            string2 = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 5))))
                            {
                                string2 = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 7)));
                            }
                            string3 = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 1))))
                            {
                                string3 = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            string4 = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 2))))
                            {
                                string4 = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 8)));
                            }
                            size = 0L;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 5))))
                            {
                                size = sqlReader.GetInt64(sqlReader.GetOrdinal(StringTable.uk("", 8)));
                            }
                            int4 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 0))))
                            {
                                int4 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 7)));
                            }
                            double1 = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 6))))
                            {
                                double1 = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 8))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            double2 = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 7))))
                            {
                                double2 = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 6))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            double3 = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 8))))
                            {
                                double3 = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 1))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            double4 = 0.0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 8))))
                            {
                                double4 = Convert.ToDouble(sqlReader.GetDouble(sqlReader.GetOrdinal(StringTable.uk("", 6))), CultureInfo.InvariantCulture.NumberFormat);
                            }
                            string5 = string.Empty;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 7))))
                            {
                                string5 = sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            int5 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 6))))
                            {
                                int5 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 4)));
                            }
                            int6 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 0))))
                            {
                                int6 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            int7 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 4))))
                            {
                                int7 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 1)));
                            }
                            int8 = 0;
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 3))))
                            {
                                int8 = sqlReader.GetInt32(sqlReader.GetOrdinal(StringTable.uk("", 2)));
                            }
                            dateTime = default(DateTime);
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 2))))
                            {
                                dateTime = Convert.ToDateTime(sqlReader.GetDateTime(sqlReader.GetOrdinal(StringTable.uk("", 3))), CultureInfo.InvariantCulture.DateTimeFormat);
                            }
                            if (!sqlReader.IsDBNull(sqlReader.GetOrdinal(StringTable.uk("", 3))))
                            {
                                sqlReader.GetString(sqlReader.GetOrdinal(StringTable.uk("", 5)));
                            }
                            FileRecord item = new FileRecord(dateTime2, int1, int2, int3, string1, string2, string3, string4, (ulong)size, int4, double1, double2, double3, double4, string5, int5, int6, int7, int8, dateTime, StringTable.uk("", 5));
                            list.Add(item);
                        }
                    }
                }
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
    

    internal DataTable ToDataTable()
    {
        DataTable result;
        try
        {
            using (DataTable dataTable = new DataTable())
            {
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
                using (SQLiteConnection sqlConn = DatabaseHelper.dj(this.databasePath))
                {
                    using (SQLiteCommand sqlComm = new SQLiteCommand(sqlConn))
                    {
                        sqlComm.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 7), StringTable.uk("", 7));
                        using (SQLiteDataAdapter sqlAdapter = new SQLiteDataAdapter(sqlComm))
                        {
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

    internal void Remove(FileRecord record)
    {
        try
        {
            using (SQLiteConnection connection = DatabaseHelper.dj(this.databasePath))
            {
                using (SQLiteCommand command = new SQLiteCommand(connection))
                {
                    command.CommandText = string.Format(CultureInfo.InvariantCulture, StringTable.uk("", 5), StringTable.uk("", 2), StringTable.uk("", 5), StringTable.uk("", 6));
                    DatabaseHelper.dg(command, StringTable.uk("", 3), record.FileHash());
                    DatabaseHelper.dg(command, StringTable.uk("", 1), (long)record.FileSize());
                    command.ExecuteNonQuery();
                }
            }
        }
        catch (SQLiteException exception)
        {
            WhitelistCloud.DeveloperLog.LogError(StringTable.uk("", 2) + exception.Message + StringTable.uk("", 0) + exception.StackTrace);
        }
    }

    internal static readonly string SchemaSql = string.Format(CultureInfo.InvariantCulture,StringTable.uk("", 3),new object[]{StringTable.uk("", 5),StringTable.uk("", 3),StringTable.uk("", 5),StringTable.uk("", 1),StringTable.uk("", 0),StringTable.uk("", 5),StringTable.uk("", 6),StringTable.uk("", 8),StringTable.uk("", 4),StringTable.uk("", 4),StringTable.uk("", 2),StringTable.uk("", 5),StringTable.uk("", 7),StringTable.uk("", 8),StringTable.uk("", 0),StringTable.uk("", 1),StringTable.uk("", 6),StringTable.uk("", 6),StringTable.uk("", 0),StringTable.uk("", 8),StringTable.uk("", 2),StringTable.uk("", 5)});
}
