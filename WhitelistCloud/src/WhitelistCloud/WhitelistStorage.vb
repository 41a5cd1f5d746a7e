' Persists whitelist entries in a SQLite table named by Layout.Twhitelist. Rows are looked up,
' updated and deleted by the pair of file hash and file size, but the table declares no key, so
' nothing here prevents two rows with the same pair. The column-name constants feed the CREATE
' TABLE text, every INSERT, UPDATE, DELETE and SELECT statement and the DataTable columns, so
' renaming one changes every statement at once. Each public method opens its own connection
' through Storage.GetConnection on the stored path, binds values through the Storage parameter
' helpers and disposes everything before returning. Only SQLiteException is caught: it is logged
' through DeveloperLog and mapped to False, 0 or Nothing (or just logged in the two Subs), while
' any other exception reaches the caller.
Imports System.Data.SQLite
Imports System.Globalization

Namespace WhitelistCloud
Public Class WhitelistStorage
    ''' <summary>
    ''' Path handed to Storage.GetConnection by every method; set once in the constructor and never
    ''' changed afterwards.
    ''' </summary>
    Private ReadOnly DbFile As String

#Region "FieldsDictionary"

    ''' <summary>
    ''' Column names shared by the schema, every SQL statement, the reader ordinal lookups and the
    ''' DataTable columns; a change here must still match the columns of database files already
    ''' created.
    ''' </summary>
    Public Const Fcreation_time As String = "CreationTime"
    Public Const Ffile_name As String = "FileName"
    Public Const Ffile_path As String = "FilePath"
    Public Const Ffile_hash As String = "FileHash"
    Public Const Ffile_size As String = "FileSize"
    Public Const Ffile_valid_status As String = "FileValidStatus"
    Public Const Ffile_trusted_status As String = "FileTrustedStatus"
    Public Const Ffile_safe_status As String = "FileSafeStatus"
    Public Const Fsmartscreen_result As String = "SmartScreenResult"
    Public Const Falgorithm1_probability As String = "Algorithm1Probability"
    Public Const Falgorithm2_probability As String = "Algorithm2Probability"
    Public Const Falgorithm3_probability As String = "Algorithm3Probability"
    Public Const Fvoodooai_composite As String = "VoodooAiComposite"
    Public Const Fuser_name As String = "User"
    Public Const Fuser_manually_allowed As String = "UserManuallyAllowed"
    Public Const Fuser_false_positive As String = "UserFalsePositive"
    Public Const Fmachine_id As String = "MachineID"
    Public Const Fpublisher_name As String = "PublisherName"
    Public Const Fmanual_verdict As String = "ManualVerdict"
    Public Const Fmanual_verdict_date As String = "ManualVerdictDate"
    Public Const Fmalware_analyst As String = "MalwareAnalyst"
#End Region

#Region "CreateQuerry"
    Public Shared ReadOnly CreateTable As String = String.Format(CultureInfo.InvariantCulture,
"CREATE TABLE if not exists {0}
(
{1} DATETIME,
{2} INTEGER,
{3} INTEGER,
{4} INTEGER,
{5} TEXT NOT NULL,
{6} TEXT NOT NULL,
{7} TEXT NOT NULL,
{8} TEXT,
{9} INTEGER NOT NULL,
{10} INTEGER,
{11} REAL,
{12} REAL,
{13} REAL,
{14} REAL,
{15} TEXT,
{16} INTEGER,
{17} INTEGER,
{18} INTEGER,
{19} INTEGER,
{20} DATETIME,
{21} TEXT
);", Layout.Twhitelist,
Fcreation_time,
Ffile_valid_status,
Ffile_trusted_status,
Ffile_safe_status,
Ffile_name,
Ffile_path,
Ffile_hash,
Fpublisher_name,
Ffile_size,
Fsmartscreen_result,
Falgorithm1_probability,
Falgorithm2_probability,
Falgorithm3_probability,
Fvoodooai_composite,
Fuser_name,
Fuser_manually_allowed,
Fuser_false_positive,
Fmachine_id,
Fmanual_verdict,
Fmanual_verdict_date,
Fmalware_analyst)
#End Region

    ''' <summary>
    ''' Only stores the path; no connection is opened and the table is not created here.
    ''' </summary>
    Public Sub New(DatabaseFilePath As String)
        DbFile = DatabaseFilePath
    End Sub

    ''' <summary>
    ''' Returns True when at least one row matches both the hash and the size; a row with the same
    ''' hash but another size does not count. On a SQLiteException it logs and returns False, so
    ''' False means either no match or a failed query.
    ''' </summary>
    Public Function DoesWhitelistItemExists(itemHash As String, itemSize As Long) As Boolean
        Dim result As Boolean
        Try
            Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                Using cmd = New SQLiteCommand(db)
                    cmd.CommandText = String.Format(CultureInfo.InvariantCulture,
                                                "SELECT * FROM {0} WHERE {1}=@1 AND {2}=@2", Layout.Twhitelist, Ffile_hash, Ffile_size)
                    Storage.SetStringTypeCommandParameters(cmd, "@1", itemHash)
                    Storage.SetInt64TypeCommandParameters(cmd, "@2", itemSize)
                    Using reader = cmd.ExecuteReader
                        ' A single Read is enough: its result says whether any row matched, and
                        ' the remaining rows are never fetched.
                        result = reader.Read

                    End Using
                End Using
            End Using
        Catch ex As SQLiteException
            DeveloperLog.LogError("DoesWhitelistItemExists: " & ex.Message & vbCrLf & ex.StackTrace)
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Inserts one row without checking for an existing hash and size, so calling it twice for the
    ''' same file stores two rows; callers that need one row per file must check
    ''' DoesWhitelistItemExists first.
    ''' </summary>
    Public Function AddWhitelistItem(item As WhitelistItem) As Boolean
        Dim result As Boolean
        Try
            Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                Using cmd = New SQLiteCommand(db)
                    cmd.CommandText = String.Format(CultureInfo.InvariantCulture,
                "INSERT INTO {0} ({1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20},{21}) values(@1,@2,@3,@4,@5,@6,@7,@8,@9,@10,@11,@12,@13,@14,@15,@16,@17,@18,@19,@20,@21)", Layout.Twhitelist, Fcreation_time, Ffile_valid_status, Ffile_trusted_status, Ffile_safe_status, Ffile_name, Ffile_path, Ffile_hash, Fpublisher_name, Ffile_size, Fsmartscreen_result, Falgorithm1_probability, Falgorithm2_probability, Falgorithm3_probability, Fvoodooai_composite, Fuser_name, Fuser_manually_allowed, Fuser_false_positive, Fmachine_id, Fmanual_verdict, Fmanual_verdict_date, Fmalware_analyst)
                    ' @1 is the current local time, so no creation time from the item is stored;
                    ' parameters @1 to @21 line up with placeholders {1} to {21} in the column
                    ' list above.
                    Storage.SetDateTimeTypeCommandParameters(cmd, "@1", DateTime.Now)
                    Storage.SetIntTypeCommandParameters(cmd, "@2", item.ValidFile)
                    Storage.SetIntTypeCommandParameters(cmd, "@3", item.TrustedFile)
                    Storage.SetIntTypeCommandParameters(cmd, "@4", item.SafeFile)
                    Storage.SetStringTypeCommandParameters(cmd, "@5", item.FileName)
                    Storage.SetStringTypeCommandParameters(cmd, "@6", item.FilePath)
                    Storage.SetStringTypeCommandParameters(cmd, "@7", item.FileHash)
                    Storage.SetStringTypeCommandParameters(cmd, "@8", item.FilePublisher)
                    ' Bound with the same Int64 helper that every hash-and-size lookup in this
                    ' class uses for the size.
                    Storage.SetInt64TypeCommandParameters(cmd, "@9", item.FileSize)
                    Storage.SetIntTypeCommandParameters(cmd, "@10", item.SmartScreenResult)
                    Storage.SetDoubleTypeCommandParameters(cmd, "@11", item.Algorithm1Probability)
                    Storage.SetDoubleTypeCommandParameters(cmd, "@12", item.Algorithm2Probability)
                    Storage.SetDoubleTypeCommandParameters(cmd, "@13", item.Algorithm3Probability)
                    Storage.SetDoubleTypeCommandParameters(cmd, "@14", item.VoodooAiComposite)
                    Storage.SetStringTypeCommandParameters(cmd, "@15", item.User)
                    Storage.SetIntTypeCommandParameters(cmd, "@16", item.UserManuallyAllowed)
                    Storage.SetIntTypeCommandParameters(cmd, "@17", item.UserFalsePositive)
                    Storage.SetIntTypeCommandParameters(cmd, "@18", item.MachineID)
                    Storage.SetIntTypeCommandParameters(cmd, "@19", item.ManualVerdict)
                    Storage.SetDateTimeTypeCommandParameters(cmd, "@20", item.ManualVerdictDate)
                    Storage.SetStringTypeCommandParameters(cmd, "@21", item.MalwareAnalyst)
                    ' True only when exactly one row was inserted; a constraint failure raises a
                    ' SQLiteException and ends in the Catch instead.
                    result = cmd.ExecuteNonQuery() = 1
                End Using
            End Using
        Catch ex As SQLiteException

            DeveloperLog.LogError("AddWhitelistItem: " & ex.Message & vbCrLf & ex.StackTrace)
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Counts rows with a zero in at least one of the valid, trusted or safe status columns that
    ''' the user has neither manually allowed nor marked as a false positive. Example: valid 1,
    ''' trusted 0, safe 1, allowed 0, false positive 0 is counted; the same row with false positive
    ''' 1 is not. Under SQL comparison rules a NULL in UserManuallyAllowed or UserFalsePositive
    ''' keeps the row out of the count.
    ''' </summary>
    Public Function GetNotSafeItemsCount() As Integer
        Dim returnValue As Integer
        Try
            Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                Using cmd = New SQLiteCommand(db)
                    cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "SELECT * FROM {0} WHERE ({1}=0 OR {2}=0 OR {3}=0) AND {4}=0 AND {5}=0", Layout.Twhitelist, Ffile_trusted_status, Ffile_safe_status, Ffile_valid_status, Fuser_manually_allowed, Fuser_false_positive)
                    Using readercount = cmd.ExecuteReader
                        ' The empty loop steps through every row so that StepCount afterwards
                        ' holds the number of rows read; no column values are used.
                        While readercount.Read()
                        End While

                        returnValue = readercount.StepCount
                    End Using
                End Using
            End Using
        Catch ex As SQLiteException

            DeveloperLog.LogError("GetNotSafeItemsCount: " & ex.Message & vbCrLf & ex.StackTrace)
            ' A 0 after a failure cannot be told apart from a query that matched no rows.
            returnValue = 0
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Looks at the first row matching the item's hash and size and returns True when its
    ''' SmartScreenResult or its ManualVerdict equals 1; any other value, such as 0 or 2 in both,
    ''' gives False. Later rows with the same pair are never examined, and no match at all returns
    ''' False.
    ''' </summary>
    Public Function GetScanResult(item As WhitelistItem) As Boolean
        Dim returnValue As Boolean
        Try
            Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                Using cmd = New SQLiteCommand(db)
                    cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "SELECT * FROM {0} WHERE {1}=@1 AND {2}=@2", Layout.Twhitelist, Ffile_hash, Ffile_size)
                    Storage.SetStringTypeCommandParameters(cmd, "@1", item.FileHash)
                    Storage.SetInt64TypeCommandParameters(cmd, "@2", item.FileSize)
                    Using reader = cmd.ExecuteReader
                        While reader.Read
                            ' VB Or evaluates both sides, so both columns are read even when the
                            ' first already equals 1.
                            If (reader.GetInt32(reader.GetOrdinal(Fsmartscreen_result)) = 1) Or (reader.GetInt32(reader.GetOrdinal(Fmanual_verdict)) = 1) Then
                                returnValue = True
                            Else
                                returnValue = False
                            End If
                            ' Returning inside the loop leaves on the first row; the Using blocks
                            ' still dispose the reader, command and connection.
                            Return returnValue
                        End While
                        ' Reached only when the query returned no rows.
                        returnValue = False
                    End Using
                End Using
            End Using
        Catch ex As SQLiteException

            DeveloperLog.LogError("GetScanResult: " & ex.Message & vbCrLf & ex.StackTrace)
            returnValue = False
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Rewrites the safe status, user name, manual-allow flag and false-positive flag of the row
    ''' matching the item's hash and size; all other columns keep their stored values. The existence
    ''' check runs first on its own connection, so a missing row returns False without issuing the
    ''' UPDATE. True requires exactly one affected row: if two rows share the pair, both are updated
    ''' and the method returns False.
    ''' </summary>
    Public Function UpdateUserFalsePositive(item As WhitelistItem) As Boolean
        Dim returnValue As Boolean
        Try
            If DoesWhitelistItemExists(item.FileHash, item.FileSize) = True Then
                Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                    Using cmd = New SQLiteCommand(db)
                        ' Placeholder numbers follow the Format arguments, not their order in the
                        ' text: {1} is the safe status, {2} the hash, {3} the size, {4} the user,
                        ' {5} manually allowed and {6} false positive, and each @n below is bound
                        ' to the value for {n}.
                        cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "UPDATE {0} SET {1}=@1, {4}=@4, {5}=@5, {6}=@6 WHERE {2}=@2 AND {3}=@3", Layout.Twhitelist, Ffile_safe_status, Ffile_hash, Ffile_size, Fuser_name, Fuser_manually_allowed, Fuser_false_positive)
                        Storage.SetIntTypeCommandParameters(cmd, "@1", item.SafeFile)
                        Storage.SetStringTypeCommandParameters(cmd, "@2", item.FileHash)
                        Storage.SetInt64TypeCommandParameters(cmd, "@3", item.FileSize)
                        Storage.SetStringTypeCommandParameters(cmd, "@4", item.User)
                        Storage.SetIntTypeCommandParameters(cmd, "@5", item.UserManuallyAllowed)
                        Storage.SetIntTypeCommandParameters(cmd, "@6", item.UserFalsePositive)
                        returnValue = cmd.ExecuteNonQuery() = 1
                    End Using
                End Using
            Else
                ' No row with this hash and size exists; nothing is inserted in its place.
                returnValue = False
            End If
        Catch ex As SQLiteException

            DeveloperLog.LogError("UpdateUserFalsePositive: " & ex.Message & vbCrLf & ex.StackTrace)
            returnValue = False
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Reads every row into a new WhitelistItem, substituting a default whenever a column is NULL:
    ''' the current local time for CreationTime, DateTime.MinValue for ManualVerdictDate, 0 for
    ''' numbers and String.Empty for text. An empty table yields an empty list, while a
    ''' SQLiteException yields Nothing, so callers must test for Nothing and not only for a zero
    ''' Count.
    ''' </summary>
    Public Function GetAllWhitelistItems() As IList(Of WhitelistItem)
        Dim returnValue As IList(Of WhitelistItem)
        Try
            Dim items As IList(Of WhitelistItem) = New List(Of WhitelistItem)
            Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                Using cmd = New SQLiteCommand(db)
                    cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "SELECT * FROM {0}", Layout.Twhitelist)
                    Using reader = cmd.ExecuteReader
                        While reader.Read()

                            ' A NULL creation time becomes the time of this read, so the same row
                            ' can report different times on different calls.
                            Dim itmCreationTime As DateTime = DateTime.Now
                            If Not reader.IsDBNull(reader.GetOrdinal(Fcreation_time)) Then
                                ' The value read is already a DateTime, so Convert.ToDateTime
                                ' returns it unchanged and the format provider has no effect.
                                itmCreationTime = Convert.ToDateTime(reader.GetDateTime(reader.GetOrdinal(Fcreation_time)), CultureInfo.InvariantCulture.DateTimeFormat)
                            End If

                            Dim itmValidFile As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Ffile_valid_status)) Then
                                itmValidFile = reader.GetInt32(reader.GetOrdinal(Ffile_valid_status))
                            End If

                            Dim itmTrustedFile As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Ffile_trusted_status)) Then
                                itmTrustedFile = reader.GetInt32(reader.GetOrdinal(Ffile_trusted_status))
                            End If

                            Dim itmSafeFile As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Ffile_safe_status)) Then
                                itmSafeFile = reader.GetInt32(reader.GetOrdinal(Ffile_safe_status))
                            End If

                            Dim itmFileName As String = String.Empty
                            If Not reader.IsDBNull(reader.GetOrdinal(Ffile_name)) Then
                                itmFileName = reader.GetString(reader.GetOrdinal(Ffile_name))
                            End If

                            Dim itmFilePath As String = String.Empty
                            If Not reader.IsDBNull(reader.GetOrdinal(Ffile_path)) Then
                                itmFilePath = reader.GetString(reader.GetOrdinal(Ffile_path))
                            End If

                            Dim itmFileHash As String = String.Empty
                            If Not reader.IsDBNull(reader.GetOrdinal(Ffile_hash)) Then
                                itmFileHash = reader.GetString(reader.GetOrdinal(Ffile_hash))
                            End If

                            Dim itmFilePublisher As String = String.Empty
                            If Not reader.IsDBNull(reader.GetOrdinal(Fpublisher_name)) Then
                                itmFilePublisher = reader.GetString(reader.GetOrdinal(Fpublisher_name))
                            End If

                            Dim itmFileSize As Long = 0L
                            If Not reader.IsDBNull(reader.GetOrdinal(Ffile_size)) Then
                                ' Read as Int64 and later passed through CULng for the
                                ' constructor; a stored negative size makes that conversion raise
                                ' an OverflowException, which the SQLiteException Catch does not
                                ' handle.
                                itmFileSize = reader.GetInt64(reader.GetOrdinal(Ffile_size))
                            End If

                            Dim itmSmartScreenResult As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Fsmartscreen_result)) Then
                                itmSmartScreenResult = reader.GetInt32(reader.GetOrdinal(Fsmartscreen_result))
                            End If

                            Dim itmAlgorithm1Probability As Double = 0.0
                            If Not reader.IsDBNull(reader.GetOrdinal(Falgorithm1_probability)) Then
                                itmAlgorithm1Probability = Convert.ToDouble(reader.GetDouble(reader.GetOrdinal(Falgorithm1_probability)), CultureInfo.InvariantCulture.NumberFormat)
                            End If

                            Dim itmAlgorithm2Probability As Double = 0.0
                            If Not reader.IsDBNull(reader.GetOrdinal(Falgorithm2_probability)) Then
                                itmAlgorithm2Probability = Convert.ToDouble(reader.GetDouble(reader.GetOrdinal(Falgorithm2_probability)), CultureInfo.InvariantCulture.NumberFormat)
                            End If

                            Dim itmAlgorithm3Probability As Double = 0.0
                            If Not reader.IsDBNull(reader.GetOrdinal(Falgorithm3_probability)) Then
                                itmAlgorithm3Probability = Convert.ToDouble(reader.GetDouble(reader.GetOrdinal(Falgorithm3_probability)), CultureInfo.InvariantCulture.NumberFormat)
                            End If

                            Dim itmVoodooAiComposite As Double = 0.0
                            If Not reader.IsDBNull(reader.GetOrdinal(Fvoodooai_composite)) Then
                                itmVoodooAiComposite = Convert.ToDouble(reader.GetDouble(reader.GetOrdinal(Fvoodooai_composite)), CultureInfo.InvariantCulture.NumberFormat)
                            End If

                            Dim itmUser As String = String.Empty
                            If Not reader.IsDBNull(reader.GetOrdinal(Fuser_name)) Then
                                itmUser = reader.GetString(reader.GetOrdinal(Fuser_name))
                            End If

                            Dim itmUserManuallyAllowed As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Fuser_manually_allowed)) Then
                                itmUserManuallyAllowed = reader.GetInt32(reader.GetOrdinal(Fuser_manually_allowed))
                            End If

                            Dim itmUserFalsePositive As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Fuser_false_positive)) Then
                                itmUserFalsePositive = reader.GetInt32(reader.GetOrdinal(Fuser_false_positive))
                            End If

                            Dim itmMachineID As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Fmachine_id)) Then
                                itmMachineID = reader.GetInt32(reader.GetOrdinal(Fmachine_id))
                            End If

                            Dim itmManualVerdict As Integer = 0
                            If Not reader.IsDBNull(reader.GetOrdinal(Fmanual_verdict)) Then
                                itmManualVerdict = reader.GetInt32(reader.GetOrdinal(Fmanual_verdict))
                            End If

                            ' A NULL ManualVerdictDate becomes DateTime.MinValue, unlike
                            ' CreationTime, which falls back to the current time.
                            Dim itmManualVerdictDate As DateTime = DateTime.MinValue
                            If Not reader.IsDBNull(reader.GetOrdinal(Fmanual_verdict_date)) Then
                                itmManualVerdictDate = Convert.ToDateTime(reader.GetDateTime(reader.GetOrdinal(Fmanual_verdict_date)), CultureInfo.InvariantCulture.DateTimeFormat)
                            End If

                            Dim itmMalwareAnalyst As String = String.Empty
                            If Not reader.IsDBNull(reader.GetOrdinal(Fmalware_analyst)) Then
                                itmMalwareAnalyst = reader.GetString(reader.GetOrdinal(Fmalware_analyst))
                            End If

                            ' Arguments follow the table's column order, with the size narrowed to
                            ' an unsigned value by CULng.
                            items.Add(New WhitelistItem(itmCreationTime,
                                                        itmValidFile,
                                                        itmTrustedFile,
                                                        itmSafeFile,
                                                        itmFileName,
                                                        itmFilePath,
                                                        itmFileHash,
                                                        itmFilePublisher,
                                                        CULng(itmFileSize),
                                                        itmSmartScreenResult,
                                                        itmAlgorithm1Probability,
                                                        itmAlgorithm2Probability,
                                                        itmAlgorithm3Probability,
                                                        itmVoodooAiComposite,
                                                        itmUser,
                                                        itmUserManuallyAllowed,
                                                        itmUserFalsePositive,
                                                        itmMachineID,
                                                        itmManualVerdict,
                                                        itmManualVerdictDate,
                                                        itmMalwareAnalyst))
                        End While
                    End Using
                End Using
                ' Assigned only after the reader and command have been disposed, so a
                ' SQLiteException during the read leaves the Catch to set Nothing.
                returnValue = items
            End Using
        Catch ex As SQLiteException
            DeveloperLog.LogError("GetAllWhitelistItems: " & ex.Message & vbCrLf & ex.StackTrace)
            returnValue = Nothing
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Builds a DataTable whose columns are declared before filling: CreationTime is typed as
    ''' DateTime, and every other column is added without a type and so gets the DataColumn default
    ''' type, String. SQLiteDataAdapter.Fill matches result columns to these by name, so numbers and
    ''' the manual verdict date arrive as text. Returns Nothing on a SQLiteException.
    ''' </summary>
    Public Function GetAllWhitelistItemsTable() As DataTable
        Dim returnValue As DataTable
        Try
            Using items = New DataTable
                items.Columns.Add(Fcreation_time, GetType(DateTime))
                items.Columns.Add(Ffile_valid_status)
                items.Columns.Add(Ffile_trusted_status)
                items.Columns.Add(Ffile_safe_status)
                items.Columns.Add(Ffile_name)
                items.Columns.Add(Ffile_path)
                items.Columns.Add(Ffile_hash)
                items.Columns.Add(Fpublisher_name)
                items.Columns.Add(Ffile_size)
                items.Columns.Add(Fsmartscreen_result)
                items.Columns.Add(Falgorithm1_probability)
                items.Columns.Add(Falgorithm2_probability)
                items.Columns.Add(Falgorithm3_probability)
                items.Columns.Add(Fvoodooai_composite)
                items.Columns.Add(Fuser_name)
                items.Columns.Add(Fuser_manually_allowed)
                items.Columns.Add(Fuser_false_positive)
                items.Columns.Add(Fmachine_id)
                items.Columns.Add(Fmanual_verdict)
                items.Columns.Add(Fmanual_verdict_date)
                items.Columns.Add(Fmalware_analyst)
                Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                    Using cmd = New SQLiteCommand(db)
                        cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "SELECT * FROM {0}", Layout.Twhitelist)
                        Using dr As New SQLiteDataAdapter(cmd)
                            ' Fill adds one DataRow per table row; an empty table leaves only the
                            ' column definitions.
                            dr.Fill(items)
                        End Using
                    End Using
                    returnValue = items
                End Using
            End Using
        Catch ex As SQLiteException

            DeveloperLog.LogError("GetAllWhitelistItemsTable: " & ex.Message & vbCrLf & ex.StackTrace)
            returnValue = Nothing
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Deletes every row matching the item's hash and size, duplicates included, and reports
    ''' nothing: a missing row and a logged SQLiteException both return silently.
    ''' </summary>
    Public Sub RemoveWhitelistItem(item As WhitelistItem)
        Try
            Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                Using cmd = New SQLiteCommand(db)
                    cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "DELETE FROM {0} WHERE {1}=@1 and {2}=@2", Layout.Twhitelist, Ffile_hash, Ffile_size)
                    Storage.SetStringTypeCommandParameters(cmd, "@1", item.FileHash)
                    Storage.SetInt64TypeCommandParameters(cmd, "@2", item.FileSize)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As SQLiteException
            DeveloperLog.LogError("RemoveWhitelistItem: " & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes all rows but keeps the table and its columns, so CreateTable need not be run again
    ''' before new inserts; a failure is only logged.
    ''' </summary>
    Public Sub ClearAll()
        Try
            Using db As SQLiteConnection = Storage.GetConnection(DbFile)
                Using cmd = New SQLiteCommand(db)
                    cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "DELETE FROM {0}", Layout.Twhitelist)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As SQLiteException
            DeveloperLog.LogError("ClearAll: " & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

End Class
End Namespace
