using System;
using System.Data.SQLite;
using WhitelistCloud;

internal class SettingsStore
{
	internal static readonly string TableSchema = string.Format(StringTable.uk("", 8), StringTable.uk("", 6), StringTable.uk("", 5), StringTable.uk("", 0), StringTable.uk("", 7));

	private readonly string databasePath;

	internal SettingsStore(string path)
	{
		databasePath = path;
	}

	internal bool Contains(string name)
	{
		return Load(name) != null;
	}

	private StoredValue Load(string name)
	{
		string query = string.Format(StringTable.uk("", 7), StringTable.uk("", 5));
		StoredValue result = default(StoredValue);
		try
		{
			StoredValue jsonSetting = null;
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
							jsonSetting = new StoredValue();
							jsonSetting.ct((ValueKind)reader.GetInt32(reader.GetOrdinal(StringTable.uk("", 8))));
							jsonSetting.ct(reader.GetString(reader.GetOrdinal(StringTable.uk("", 1))));
						}
					}
				}
			}
			result = jsonSetting;
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 8) + e.Message + StringTable.uk("", 4) + e.StackTrace);
			result = null;
		}
		return result;
	}

	internal object this[string key]
	{
		get
		{
			StoredValue setting = Load(key);
			if (setting == null)
			{
				throw new ArgumentException(key + StringTable.uk("", 2));
			}
			if (setting.ct() == ValueKind.cq)
			{
				return setting.cu();
			}
			if (setting.ct() == ValueKind.cs)
			{
				return setting.cu().Equals(StringTable.uk("", 1));
			}
			if (setting.ct() == ValueKind.ct)
			{
				return new DateTime(long.Parse(setting.cu()));
			}
			if (setting.ct() == ValueKind.cr)
			{
				return int.Parse(setting.cu());
			}
			if (setting.ct() == ValueKind.cu)
			{
				return double.Parse(setting.cu(), System.Globalization.CultureInfo.InvariantCulture.NumberFormat);
			}
			throw new ArgumentException(key + StringTable.uk("", 4));
		}
		set
		{
			if (value is string)
			{
				Save(key, ValueKind.cq, (string)value);
				return;
			}
			if (value is bool)
			{
				Save(key, ValueKind.cs, Convert.ToBoolean(value) ? StringTable.uk("", 1) : StringTable.uk("", 6));
				return;
			}
			if (value is DateTime)
			{
				Save(key, ValueKind.ct, Convert.ToDateTime(value).Ticks.ToString(System.Globalization.CultureInfo.InvariantCulture));
				return;
			}
			if (value is int)
			{
				Save(key, ValueKind.cr, Convert.ToInt32(value).ToString(System.Globalization.CultureInfo.InvariantCulture));
				return;
			}
			if (value is double)
			{
				Save(key, ValueKind.cu, Convert.ToDouble(value).ToString(System.Globalization.CultureInfo.InvariantCulture));
				return;
			}
			throw new ArgumentException(key + StringTable.uk("", 2));
		}
	}

	internal string GetString2(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 8));
			}
			if (setting.ct() != ValueKind.cq)
			{
				throw new ArgumentException(name + StringTable.uk("", 5));
			}
			return setting.cu();
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 5) + e.Message + StringTable.uk("", 0) + e.StackTrace);
			return null;
		}
	}

	internal int GetInt(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 8));
			}
			if (setting.ct() != ValueKind.cr)
			{
				throw new ArgumentException(name + StringTable.uk("", 1));
			}
			return int.Parse(setting.cu());
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 1) + e.Message + StringTable.uk("", 2) + e.StackTrace);
			return 0;
		}
	}

	internal DateTime GetDateTime(string name)
	{
		try
		{
			StoredValue setting = Load(name);
			if (setting == null)
			{
				throw new ArgumentException(name + StringTable.uk("", 2));
			}
			if (setting.ct() != ValueKind.ct)
			{
				throw new ArgumentException(name + StringTable.uk("", 3));
			}
			return new DateTime(long.Parse(setting.cu()));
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
			if (setting.ct() != ValueKind.cs)
			{
				throw new ArgumentException(name + StringTable.uk("", 6));
			}
			return setting.cu().Equals(StringTable.uk("", 0));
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
			if (setting.ct() != ValueKind.cu)
			{
				throw new ArgumentException(name + StringTable.uk("", 0));
			}
			return double.Parse(setting.cu(), System.Globalization.CultureInfo.InvariantCulture.NumberFormat);
		}
		catch (SQLiteException e)
		{
			DeveloperLog.LogError(StringTable.uk("", 2) + e.Message + StringTable.uk("", 5) + e.StackTrace);
			return 0.0;
		}
	}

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

	internal void SetString(string name, string value)
	{
		try
		{
			Save(name, ValueKind.cq, value);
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
			Save(name, ValueKind.cr, value.ToString(System.Globalization.CultureInfo.InvariantCulture));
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
			Save(name, ValueKind.cs, value ? StringTable.uk("", 6) : StringTable.uk("", 8));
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
			Save(name, ValueKind.ct, value.Ticks.ToString(System.Globalization.CultureInfo.InvariantCulture));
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
			Save(name, ValueKind.cu, value.ToString(System.Globalization.CultureInfo.InvariantCulture));
		}
		catch (Exception e)
		{
			DeveloperLog.LogError(StringTable.uk("", 5) + e.Message + StringTable.uk("", 5) + e.StackTrace);
		}
	}
}
