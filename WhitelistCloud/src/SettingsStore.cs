/*
 * Persists named settings of five value kinds in an SQLite database, one row per name, holding an
 * integer kind code and the value as text. Typed setters and the indexer's setter turn a value
 * into text and pass it to Save, which calls Contains to choose between two command texts and then
 * binds the name, kind and text. Typed getters and the indexer's getter read one row through Load
 * and parse the text back according to its kind. Each call to Load, Remove or Save opens its own
 * connection from DatabaseHelper using the stored path, so no connection is shared between calls.
 */
using System;
using System.Data.SQLite;
using WhitelistCloud;

internal class SettingsStore
{
	/// <summary>
	/// Built once, when the type is initialized, by formatting StringTable entries; it belongs to
	/// the type, not to any instance or path.
	/// </summary>
	internal static readonly string TableSchema = string.Format(StringTable.uk("", 8), StringTable.uk("", 6), StringTable.uk("", 5), StringTable.uk("", 0), StringTable.uk("", 7));

	/// <summary>
	/// Passed to DatabaseHelper.GetConnection on every read and write; it is set only by the
	/// constructor.
	/// </summary>
	private readonly string databasePath;

	internal SettingsStore(string path)
	{
		databasePath = path;
	}

	/// <summary>
	/// Load also returns null after a database error, so this returns false both when the name is
	/// absent and when the lookup failed.
	/// </summary>
	internal bool Contains(string name)
	{
		return Load(name) != null;
	}

	/// <summary>
	/// Looks up a row by name and reads only the first result. Returns null when there is no row,
	/// or when an SQLiteException is thrown, which is logged instead of rethrown.
	/// </summary>
	private StoredValue Load(string name)
	{
		string query = string.Format(StringTable.uk("", 7), StringTable.uk("", 5));
		StoredValue result = default(StoredValue);
		try
		{
			StoredValue setting = null;
			using (SQLiteConnection connection = DatabaseHelper.GetConnection(databasePath))
			{
				using (SQLiteCommand command = new SQLiteCommand(connection))
				{
					command.CommandText = query;
					DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 1), name);
					using (SQLiteDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							setting = new StoredValue();
							// The kind column is read as an integer and cast straight to
							// ValueKind, which matches the (int) cast that Save binds.
							setting.Kind((ValueKind)reader.GetInt32(reader.GetOrdinal(StringTable.uk("", 8))));
							setting.Value(reader.GetString(reader.GetOrdinal(StringTable.uk("", 1))));
						}
					}
				}
			}
			result = setting;
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 8) + e.Message + StringTable.uk("", 4) + e.StackTrace);
			result = null;
		}
		return result;
	}

	/// <summary>
	/// Untyped access: the getter returns a boxed string, bool, DateTime, int or double, chosen by
	/// the stored kind. A missing name or an unrecognized kind throws ArgumentException.
	/// </summary>
	internal object this[string key]
	{
		get
		{
			StoredValue setting = Load(key);
			if (setting == null)
			{
				throw new ArgumentException(key + StringTable.uk("", 2));
			}
			if (setting.Kind() == ValueKind.String)
			{
				return setting.Value();
			}
			if (setting.Kind() == ValueKind.Boolean)
			{
				// A Boolean reads as true only when its text equals this exact StringTable entry;
				// any other text reads as false.
				return setting.Value().Equals(StringTable.uk("", 1));
			}
			if (setting.Kind() == ValueKind.DateTime)
			{
				// DateTimes are stored as tick counts, so the value comes back with
				// DateTimeKind.Unspecified whatever kind was saved.
				return new DateTime(long.Parse(setting.Value()));
			}
			if (setting.Kind() == ValueKind.Integer)
			{
				return int.Parse(setting.Value());
			}
			if (setting.Kind() == ValueKind.Double)
			{
				// Invariant culture matches the setter, so 2.5 saved as "2.5" parses back to 2.5
				// under any current culture.
				return double.Parse(setting.Value(), System.Globalization.CultureInfo.InvariantCulture.NumberFormat);
			}
			throw new ArgumentException(key + StringTable.uk("", 4));
		}
		// Dispatches on the runtime type. A boxed long such as 5L, or a float, matches no branch
		// and throws ArgumentException, and nothing is saved.
		set
		{
			if (value is string)
			{
				Save(key, ValueKind.String, (string)value);
				return;
			}
			if (value is bool)
			{
				Save(key, ValueKind.Boolean, Convert.ToBoolean(value) ? StringTable.uk("", 1) : StringTable.uk("", 6));
				return;
			}
			if (value is DateTime)
			{
				Save(key, ValueKind.DateTime, Convert.ToDateTime(value).Ticks.ToString(System.Globalization.CultureInfo.InvariantCulture));
				return;
			}
			if (value is int)
			{
				Save(key, ValueKind.Integer, Convert.ToInt32(value).ToString(System.Globalization.CultureInfo.InvariantCulture));
				return;
			}
			if (value is double)
			{
				Save(key, ValueKind.Double, Convert.ToDouble(value).ToString(System.Globalization.CultureInfo.InvariantCulture));
				return;
			}
			throw new ArgumentException(key + StringTable.uk("", 2));
		}
	}

	/// <summary>
	/// Only SQLiteException is caught here, so a missing name or the wrong kind reaches the caller
	/// as ArgumentException; for example, reading a name saved with SetInt throws.
	/// </summary>
	internal string GetString(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 8));
			}
			if (setting.Kind() != ValueKind.String)
			{
				throw new ArgumentException(name + StringTable.uk("", 5));
			}
			return setting.Value();
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 5) + e.Message + StringTable.uk("", 0) + e.StackTrace);
			return null;
		}
	}

	/// <summary>
	/// Same pattern as GetString; after a logged SQLiteException it returns 0, which looks the same
	/// as a stored zero.
	/// </summary>
	internal int GetInt(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 8));
			}
			if (setting.Kind() != ValueKind.Integer)
			{
				throw new ArgumentException(name + StringTable.uk("", 1));
			}
			return int.Parse(setting.Value());
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 1) + e.Message + StringTable.uk("", 2) + e.StackTrace);
			return 0;
		}
	}

	/// <summary>
	/// Rebuilds the value from ticks; a stored "0" gives DateTime.MinValue, which is the same as
	/// the default(DateTime) returned on error.
	/// </summary>
	internal DateTime GetDateTime(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 2));
			}
			if (setting.Kind() != ValueKind.DateTime)
			{
				throw new ArgumentException(name + StringTable.uk("", 3));
			}
			return new DateTime(long.Parse(setting.Value()));
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 1) + e.Message + StringTable.uk("", 0) + e.StackTrace);
			return default(DateTime);
		}
	}

	internal bool GetBool(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 4));
			}
			if (setting.Kind() != ValueKind.Boolean)
			{
				throw new ArgumentException(name + StringTable.uk("", 6));
			}
			return setting.Value().Equals(StringTable.uk("", 0));
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 4) + e.Message + StringTable.uk("", 2) + e.StackTrace);
			return false;
		}
	}

	internal double GetDouble(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 7));
			}
			if (setting.Kind() != ValueKind.Double)
			{
				throw new ArgumentException(name + StringTable.uk("", 0));
			}
			return double.Parse(setting.Value(), System.Globalization.CultureInfo.InvariantCulture.NumberFormat);
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 2) + e.Message + StringTable.uk("", 5) + e.StackTrace);
			return 0.0;
		}
	}

	/// <summary>
	/// Deletes only after Contains finds the name, so a missing name returns false without running
	/// a delete; true means exactly one row was removed.
	/// </summary>
	internal bool Remove(string name)
	{
		try
		{
			using (SQLiteConnection connection = DatabaseHelper.GetConnection(databasePath))
			{
				using (SQLiteCommand command = new SQLiteCommand(connection))
				{
					if (Contains(name))
					{
						command.CommandText = string.Format(StringTable.uk("", 2), StringTable.uk("", 5), StringTable.uk("", 7));
						DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 1), name);
						return command.ExecuteNonQuery() == 1;
					}
					return false;
				}
			}
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 2) + e.Message + StringTable.uk("", 2) + e.StackTrace);
			return false;
		}
	}

	/// <summary>
	/// Works as an upsert in two steps: Contains picks one of two command texts, then the same
	/// three parameters (name, kind code, text) are bound to whichever was chosen. Returns true
	/// only when exactly one row changed; an SQLiteException is logged and gives false.
	/// </summary>
	private bool Save(string name, ValueKind type, string value)
	{
		try
		{
			using (SQLiteConnection connection = DatabaseHelper.GetConnection(databasePath))
			{
				using (SQLiteCommand command = new SQLiteCommand(connection))
				{
					if (!Contains(name))
					{
						command.CommandText = string.Format(StringTable.uk("", 3), StringTable.uk("", 1), StringTable.uk("", 4), StringTable.uk("", 2), StringTable.uk("", 0));
					}
					else
					{
						command.CommandText = string.Format(StringTable.uk("", 6), StringTable.uk("", 0), StringTable.uk("", 4), StringTable.uk("", 4), StringTable.uk("", 8));
					}
					DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 1), name);
					DatabaseHelper.SetIntTypeCommandParameters(command, StringTable.uk("", 8), (int)type);
					DatabaseHelper.SetStringTypeCommandParameters(command, StringTable.uk("", 6), value);
					return command.ExecuteNonQuery() == 1;
				}
			}
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 0) + e.Message + StringTable.uk("", 2) + e.StackTrace);
			return false;
		}
	}

	/// <summary>
	/// Each Set method discards Save's result and logs any exception, so a failed write does not
	/// reach the caller.
	/// </summary>
	internal void SetString(string name, string value)
	{
		try
		{
			Save(name, ValueKind.String, value);
		}
		catch (Exception e)
		{
			DeveloperLog.LogError(StringTable.uk("", 2) + e.Message + StringTable.uk("", 1) + e.StackTrace);
		}
	}

	internal void SetInt(string name, int value)
	{
		try
		{
			// Invariant formatting keeps the text parseable by GetInt; for example, -7 is written
			// as "-7" whatever negative sign the current culture uses.
			Save(name, ValueKind.Integer, value.ToString(System.Globalization.CultureInfo.InvariantCulture));
		}
		catch (Exception e)
		{
			DeveloperLog.LogError(StringTable.uk("", 4) + e.Message + StringTable.uk("", 4) + e.StackTrace);
		}
	}

	internal void SetBool(string name, bool value)
	{
		try
		{
			Save(name, ValueKind.Boolean, value ? StringTable.uk("", 6) : StringTable.uk("", 8));
		}
		catch (Exception e)
		{
			DeveloperLog.LogError(StringTable.uk("", 2) + e.Message + StringTable.uk("", 3) + e.StackTrace);
		}
	}

	internal void SetDateTime(string name, DateTime value)
	{
		try
		{
			// Only the ticks are stored, so a UTC and a local DateTime with equal ticks save
			// identical text.
			Save(name, ValueKind.DateTime, value.Ticks.ToString(System.Globalization.CultureInfo.InvariantCulture));
		}
		catch (Exception e)
		{
			DeveloperLog.LogError(StringTable.uk("", 7) + e.Message + StringTable.uk("", 8) + e.StackTrace);
		}
	}

	internal void SetDouble(string name, double value)
	{
		try
		{
			// Written with a period as the decimal separator, for example 0.25 as "0.25", to match
			// the invariant parse in GetDouble.
			Save(name, ValueKind.Double, value.ToString(System.Globalization.CultureInfo.InvariantCulture));
		}
		catch (Exception e)
		{
			DeveloperLog.LogError(StringTable.uk("", 5) + e.Message + StringTable.uk("", 5) + e.StackTrace);
		}
	}
}
