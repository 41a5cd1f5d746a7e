/*
 * Blocks a program's network traffic through Windows Firewall rules, and defines the
 * password-protected SQLite whitelist file and the record kept for each whitelisted file.
 * FirewallRules gets the firewall policy from a COM object created by a looked-up name. It then
 * finds rules either by application path with the all-profiles scope and the any-protocol value,
 * or by a name prefix. A failure on one rule is logged or swallowed so the scan goes on to the
 * next rule. Storage rebuilds the database file from scratch, builds connection strings and adds
 * typed command parameters. WhitelistItem is a serializable record whose constructor stores empty
 * strings in place of null.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.Linq.Expressions;
using System.Runtime.ExceptionServices;
using System.Runtime.Serialization;
using System.Security.Cryptography;
using System.Security.Permissions;
using WhitelistCloudService;
using System.Runtime.CompilerServices;
using Microsoft.Win32;
using System.Management;

class FirewallRules
{
	// The service's calls, done by Firewall.vb: block the program the given way, drop every rule.
	internal static bool AddFirewallRule(string applicationPath, int direction)
	{
		// The direction reaches Firewall.CheckAddFirewallRule only through the shared
		// AgentSettings.FirewallMode, which is set before the call and stays set after it.
		AgentSettings.FirewallMode = direction;
		return Firewall.CheckAddFirewallRule(applicationPath);
	}

	internal static bool RemoveAllRules()
	{
		return Firewall.ClearRules();
	}

	/// <summary>
	/// Returns true both when rules are added and when nothing needs adding. It returns false only
	/// when an exception escapes the outer try, for example when the policy object can't be
	/// created.
	/// </summary>
	internal static bool AddBlockRules(string applicationPath, int direction)
	{
		NetFwTypeLib.INetFwPolicy2 pol;
		string ruleName;
		NetFwTypeLib.NET_FW_PROFILE_TYPE2_ firewallProfiles;
		ProtocolType protocolType;

		try
		{
			// Paths that contain the looked-up string get no rules, yet the method still returns
			// true.
			if (applicationPath.Contains(StringLookup.ln("", 0)))
			{
				return true;
			}

			// Clears this path's existing matching rules first. Its bool result is ignored, so a
			// failed clean-up doesn't stop the add.
			RemoveAppRules(applicationPath);

			pol = (NetFwTypeLib.INetFwPolicy2)Microsoft.VisualBasic.Interaction.CreateObject(StringLookup.ln("", 0));

			ruleName = StringLookup.ln("", 5) + applicationPath;
			firewallProfiles = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL;
			protocolType = ProtocolType.Any;


			// The duplicate check compares the path without regard to case and needs the same
			// all-profiles scope and any-protocol value that the new rules get. For example, a
			// rule for "c:\app.exe" makes a call for "C:\App.exe" return true with nothing added.
			foreach (NetFwTypeLib.INetFwRule rule in pol.Rules)
			{
				try
				{
					if (!string.IsNullOrEmpty(rule.ApplicationName) &&
							string.Compare(applicationPath, rule.ApplicationName, StringComparison.InvariantCultureIgnoreCase) == 0 &&
							rule.Profiles == (int)firewallProfiles &&
							rule.Protocol == (int)protocolType)
					{
						return true;
					}
				}
				catch (Exception ex)
				{
					// A rule whose properties throw when read is logged and skipped, and the scan
					// goes on.
					DeveloperLog.LogError(StringLookup.ln("", 0) + ex.Message + StringLookup.ln("", 3) + ex.StackTrace);
				}
			}

			// A direction equal to AgentSettings.FirewallModeBoth passes this test and the
			// outbound one, giving two rules with the same name. A direction equal to none of the
			// three settings adds no rule and still returns true.
			if (direction == AgentSettings.FirewallModeInbound || direction == AgentSettings.FirewallModeBoth)
			{
				NetFwTypeLib.INetFwRule inboundRule = (NetFwTypeLib.INetFwRule)Microsoft.VisualBasic.Interaction.CreateObject(StringLookup.ln("", 8));

				inboundRule.Direction = NetFwTypeLib.NET_FW_RULE_DIRECTION_.NET_FW_RULE_DIR_IN;
				inboundRule.Action = NetFwTypeLib.NET_FW_ACTION_.NET_FW_ACTION_BLOCK;
				inboundRule.Name = ruleName;
				inboundRule.ApplicationName = applicationPath;
				inboundRule.Profiles = (int)firewallProfiles;
				inboundRule.Protocol = (int)protocolType;
				inboundRule.Enabled = true;
				inboundRule.InterfaceTypes = StringLookup.ln("", 2);

				// Adding to pol.Rules is what puts the rule into the live firewall policy. The
				// settings above must be made before this call.
				pol.Rules.Add(inboundRule);
			}

			if (direction == AgentSettings.FirewallModeOutbound || direction == AgentSettings.FirewallModeBoth)
			{
				NetFwTypeLib.INetFwRule outboundRule = (NetFwTypeLib.INetFwRule)Microsoft.VisualBasic.Interaction.CreateObject(StringLookup.ln("", 6));

				outboundRule.Direction = NetFwTypeLib.NET_FW_RULE_DIRECTION_.NET_FW_RULE_DIR_OUT;
				outboundRule.Action = NetFwTypeLib.NET_FW_ACTION_.NET_FW_ACTION_BLOCK;
				outboundRule.Name = ruleName;
				outboundRule.ApplicationName = applicationPath;
				outboundRule.Profiles = (int)firewallProfiles;
				outboundRule.Protocol = (int)protocolType;
				outboundRule.Enabled = true;
				outboundRule.InterfaceTypes = StringLookup.ln("", 1);

				pol.Rules.Add(outboundRule);
			}

			return true;
		}
		catch (Exception ex)
		{
			DeveloperLog.LogError(StringLookup.ln("", 1) + ex.Message + StringLookup.ln("", 6) + ex.StackTrace);
		}
		return false;
	}

	/// <summary>
	/// Returns false only when the policy can't be reached. Failures on single rules are logged and
	/// the loop goes on to the next rule.
	/// </summary>
	internal static bool RemoveAppRules(string applicationPath)
	{
		NetFwTypeLib.INetFwPolicy2 pol;
		string ruleName;
		NetFwTypeLib.NET_FW_PROFILE_TYPE2_ firewallProfiles;
		ProtocolType protocolType;

		try
		{
			pol = (NetFwTypeLib.INetFwPolicy2)Microsoft.VisualBasic.Interaction.CreateObject(StringLookup.ln("", 2));

			ruleName = StringLookup.ln("", 4) + applicationPath;
			firewallProfiles = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL;
			protocolType = ProtocolType.Any;


			foreach (NetFwTypeLib.INetFwRule rule in pol.Rules)
			{
				try
				{
					if (!string.IsNullOrEmpty(rule.ApplicationName) &&
							string.Compare(applicationPath, rule.ApplicationName, StringComparison.InvariantCultureIgnoreCase) == 0 &&
							rule.Profiles == (int)firewallProfiles &&
							rule.Protocol == (int)protocolType)
					{
						// The removal goes by the name built from the looked-up string and the
						// path, not by the matched rule's own name.
						pol.Rules.Remove(ruleName);
					}
				}
				catch (Exception ex)
				{
					DeveloperLog.LogError(StringLookup.ln("", 2) + ex.Message + StringLookup.ln("", 7) + ex.StackTrace);
				}
			}
			return true;
		}
		catch (Exception ex)
		{
			DeveloperLog.LogError(StringLookup.ln("", 0) + ex.Message + StringLookup.ln("", 4) + ex.StackTrace);
			return false;
		}
	}

	/// <summary>
	/// Removes block rules whose target file no longer exists. For a rule named
	/// "&lt;prefix&gt;C:\gone.exe", the name is checked against the prefix without regard to case,
	/// then the prefix is replaced with nothing. The rule is dropped when
	/// File.Exists("C:\gone.exe") is false.
	/// </summary>
	internal static bool RemoveStaleRules()
	{
		string prefixToMatch;
		NetFwTypeLib.NET_FW_PROFILE_TYPE2_ firewallProfiles;
		ProtocolType protocolType;

		try
		{
			NetFwTypeLib.INetFwPolicy2 pol = (NetFwTypeLib.INetFwPolicy2)Microsoft.VisualBasic.Interaction.CreateObject(StringLookup.ln("", 8));

			prefixToMatch = StringLookup.ln("", 8);
			firewallProfiles = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL;
			protocolType = ProtocolType.Any;

			// The empty catch below means a rule that can't be read or removed is skipped
			// silently, and the method still returns true.
			foreach (NetFwTypeLib.INetFwRule rule in pol.Rules)
			{
				try
				{
					if (rule.Name.ToLower().StartsWith(prefixToMatch.ToLower()) &&
						rule.Profiles == (int)firewallProfiles &&
						rule.Protocol == (int)protocolType &&
						!File.Exists(rule.Name.Replace(prefixToMatch, null)))
					{
						pol.Rules.Remove(rule.Name);
					}
				}
				catch (Exception)
				{
				}
			}
			return true;
		}
		catch (Exception ex)
		{
			DeveloperLog.LogError(StringLookup.ln("", 8) + ex.Message + StringLookup.ln("", 5) + ex.StackTrace);
			return false;
		}
	}

	/// <summary>
	/// Unlike RemoveStaleRules, this removes every all-profiles, any-protocol rule whose name
	/// starts with the prefix, whether or not its file still exists.
	/// </summary>
	internal static bool RemovePrefixedRules()
	{
		string prefixToMatch;
		NetFwTypeLib.NET_FW_PROFILE_TYPE2_ firewallProfiles;
		ProtocolType protocolType;

		try
		{
			NetFwTypeLib.INetFwPolicy2 pol = (NetFwTypeLib.INetFwPolicy2)Microsoft.VisualBasic.Interaction.CreateObject(StringLookup.ln("", 0));

			prefixToMatch = StringLookup.ln("", 2);
			firewallProfiles = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL;
			protocolType = ProtocolType.Any;


			foreach (NetFwTypeLib.INetFwRule rule in pol.Rules)
			{
				try
				{
					if (rule.Name.ToLower().StartsWith(prefixToMatch.ToLower()) &&
						rule.Profiles == (int)firewallProfiles &&
						rule.Protocol == (int)protocolType)
					{
						pol.Rules.Remove(rule.Name);
					}
				}
				catch (Exception)
				{
				}
			}
			return true;
		}
		catch (Exception ex)
		{
			DeveloperLog.LogError(StringLookup.ln("", 4) + ex.Message + StringLookup.ln("", 5) + ex.StackTrace);
			return false;
		}
	}

	/// <summary>
	/// Tcp and Udp carry the IP protocol numbers 6 and 17, and Any carries 256, the value the
	/// firewall API uses for any protocol. Values are cast to int for comparison with
	/// INetFwRule.Protocol.
	/// </summary>
	internal enum ProtocolType
	{
		Tcp = 6,
		Udp = 17,
		Any = 256
	}
}

namespace WhitelistCloudService
{
	public class Storage
	{
		// The whitelist table, as the client's WhitelistStorage names its columns: both open the same file.
		public const string ItemTableName = "Whitelist";
		public const string ItemTableCreationTimeColumn = "CreationTime";
		public const string ItemTableValidColumn = "FileValidStatus";
		public const string ItemTableTrustedColumn = "FileTrustedStatus";
		public const string ItemTableSafeFileColumn = "FileSafeStatus";
		public const string ItemTableManualVerdictSafeFileColumn = "FileSafeStatus";
		public const string ItemTableFileNameColumn = "FileName";
		public const string ItemTableFilePathColumn = "FilePath";
		public const string ItemTableFileHashColumn = "FileHash";
		public const string ItemTablePublisherColumn = "PublisherName";
		public const string ItemTableFileSizeColumn = "FileSize";
		public const string ItemTableSmartScreenResultColumn = "SmartScreenResult";
		public const string ItemTableAlgorithm1ProbabilityColumn = "Algorithm1Probability";
		public const string ItemTableAlgorithm2ProbabilityColumn = "Algorithm2Probability";
		public const string ItemTableAlgorithm3ProbabilityColumn = "Algorithm3Probability";
		public const string ItemTableVoodooAiCompositeColumn = "VoodooAiComposite";
		public const string ItemTableUserColumn = "User";
		public const string ItemTableUserManuallyAllowedColumn = "UserManuallyAllowed";
		public const string ItemTableUserFalsePositiveColumn = "UserFalsePositive";
		public const string ItemTableMachineIdColumn = "MachineID";
		public const string ItemTableManualVerdictColumn = "ManualVerdict";
		public const string ItemTableManualVerdictDateColumn = "ManualVerdictDate";
		public const string ItemTableMalwareAnalystColumn = "MalwareAnalyst";

		/// <summary>
		/// Builds a new, empty whitelist file at the given path from the table-creation command in
		/// WhitelistStorage.CreateTable.
		/// </summary>
		public static bool InitializeWhitelistFileSchema(string whitelistFileFullPath)
		{
			return InitFileSchema(whitelistFileFullPath, WhitelistStorage.CreateTable);
		}

		/// <summary>
		/// Any existing file at the path is deleted first, so every call starts from an empty
		/// database and earlier rows are lost. Returns true once the create command has run, and
		/// false after an SQLite failure.
		/// </summary>
		private static bool InitFileSchema(string fullPath, string createCommand)
		{
			bool ret = false;
			try
			{
				if (File.Exists(fullPath))
					File.Delete(fullPath);

				using (var connectionForCreatingFile = new SQLiteConnection(BuildConnectionString(fullPath)))
				{
					// System.Data.SQLite takes the password through SetPassword before Open, so
					// the new file is created with that password.
					connectionForCreatingFile.SetPassword(StringLookup.ln("", 4));
					connectionForCreatingFile.Open();
					using (SQLiteCommand command = connectionForCreatingFile.CreateCommand())
					{
						command.CommandText = createCommand;
						command.ExecuteNonQuery();
					}
				}
				ret = true;
			}
			catch (SQLiteException ex)
			{
				// Deleting the half-built file leaves nothing behind for a later call to trip
				// over. Exceptions other than SQLiteException, such as an IO error from
				// File.Delete, are not caught here and reach the caller.
				DeveloperLog.LogError(StringLookup.ln("", 6) + ex.Message + StringLookup.ln("", 4) + ex.StackTrace);
				if (File.Exists(fullPath))
					File.Delete(fullPath);
			}
			return ret;
		}

		/// <summary>
		/// The connection string is the file path placed between two looked-up strings.
		/// </summary>
		public static string BuildConnectionString(string fullFilePath)
		{
			return StringLookup.ln("", 4) + fullFilePath + StringLookup.ln("", 4);
		}

		/// <summary>
		/// Returns a connection that is already open. The caller owns it and must dispose it to
		/// release the file.
		/// </summary>
		public static SQLiteConnection GetConnection(string fullFilePath)
		{
			SQLiteConnection sql_con = new SQLiteConnection(BuildConnectionString(fullFilePath));
			sql_con.Open();
			return sql_con;
		}

		public static void SetStringTypeCommandParameters(SQLiteCommand command, string parameterName, string data)
		{
			// A null value is stored as an empty string, so string parameters never bind as NULL.
			command.Parameters.Add(parameterName, DbType.String).Value = data ?? string.Empty;
		}

		public static void SetIntTypeCommandParameters(SQLiteCommand command, string parameterName, int data)
		{
			command.Parameters.Add(parameterName, DbType.Int32).Value = data;
		}

		public static void SetInt64TypeCommandParameters(SQLiteCommand command, string parameterName, Int64 data)
		{
			command.Parameters.Add(parameterName, DbType.Int64).Value = data;
		}

		public static void SetDateTimeTypeCommandParameters(SQLiteCommand command, string parameterName, DateTime data)
		{
			command.Parameters.Add(parameterName, DbType.DateTime).Value = data;
		}

		public static void SetDoubleTypeCommandParameters(SQLiteCommand command, string parameterName, double data)
		{
			command.Parameters.Add(parameterName, DbType.Double).Value = data;
		}
	}

	/// <summary>
	/// One whitelist row, serialized through DataContract. Each property is a DataMember backed by
	/// a field of the same name with a leading underscore.
	/// </summary>
	[DataContract]
	public class WhitelistItem : IDisposable
	{
		DateTime _TimeStamp;
		int _ValidFile;
		int _TrustedFile;
		int _SafeFile;
		string _FileName;
		string _FilePath;
		string _FileHash;
		string _FilePublisher;
		UInt64 _FileSize;
		int _SmartScreenResult;
		double _Algorithm1Probability;
		double _Algorithm2Probability;
		double _Algorithm3Probability;
		double _VoodooAiComposite;
		string _User;
		int _UserManuallyAllowed;
		int _UserFalsePositive;
		int _MachineID;
		int _ManualVerdict;
		DateTime _ManualVerdictDate;
		string _MalwareAnalyst;

		/// <summary>
		/// Copies each argument to its property. The string arguments FileName, FilePath, FileHash,
		/// FilePublisher, User and MalwareAnalyst fall back to empty strings when null, so they are
		/// non-null right after construction.
		/// </summary>
		public WhitelistItem(DateTime _TimeStamp, int _ValidFile, int _TrustedFile, int _SafeFile, string _FileName, string _FilePath,
		string _FileHash, string _FilePublisher, UInt64 _FileSize, int _SmartScreenResult, double _Algorithm1Probability,
		double _Algorithm2Probability, double _Algorithm3Probability, double _VoodooAiComposite, string _User,
		int _UserManuallyAllowed, int _UserFalsePositive, int _MachineID, int _ManualVerdict, DateTime _ManualVerdictDate,
		string _MalwareAnalyst)
		{
			TimeStamp = _TimeStamp;
			ValidFile = _ValidFile;
			TrustedFile = _TrustedFile;
			SafeFile = _SafeFile;
			FileName = _FileName ?? string.Empty;
			FilePath = _FilePath ?? string.Empty;
			FileHash = _FileHash ?? string.Empty;
			FilePublisher = _FilePublisher ?? string.Empty;
			FileSize = _FileSize;
			SmartScreenResult = _SmartScreenResult;
			Algorithm1Probability = _Algorithm1Probability;
			Algorithm2Probability = _Algorithm2Probability;
			Algorithm3Probability = _Algorithm3Probability;
			VoodooAiComposite = _VoodooAiComposite;
			User = _User ?? string.Empty;
			UserManuallyAllowed = _UserManuallyAllowed;
			UserFalsePositive = _UserFalsePositive;
			MachineID = _MachineID;
			ManualVerdict = _ManualVerdict;
			ManualVerdictDate = _ManualVerdictDate;
			MalwareAnalyst = _MalwareAnalyst ?? string.Empty;
		}

		#region MetadataProperties
		/// <summary>
		/// TimeStamp, User and ManualVerdictDate have private setters, so outside code can set them
		/// only through the constructor.
		/// </summary>
		[DataMember]
		public DateTime TimeStamp
		{
			get { return _TimeStamp; }
			private set { _TimeStamp = value; }
		}

		[DataMember]
		public int ValidFile
		{
			get { return _ValidFile; }
			set { _ValidFile = value; }
		}

		[DataMember]
		public int TrustedFile
		{
			get { return _TrustedFile; }
			set { _TrustedFile = value; }
		}

		[DataMember]
		public int SafeFile
		{
			get { return _SafeFile; }
			set { _SafeFile = value; }
		}

		[DataMember]
		public string FileName
		{
			get { return _FileName; }
			set { _FileName = value; }
		}

		[DataMember]
		public string FilePath
		{
			get { return _FilePath; }
			set { _FilePath = value; }
		}

		[DataMember]
		public string FileHash
		{
			get { return _FileHash; }
			set { _FileHash = value; }
		}

		[DataMember]
		public string FilePublisher
		{
			get { return _FilePublisher; }
			// FilePublisher and FileSize can be changed only inside this assembly or by derived
			// types.
			protected internal set { _FilePublisher = value; }
		}

		[DataMember]
		public UInt64 FileSize
		{
			get { return _FileSize; }
			protected internal set { _FileSize = value; }
		}

		[DataMember]
		public int SmartScreenResult
		{
			get { return _SmartScreenResult; }
			set { _SmartScreenResult = value; }
		}

		[DataMember]
		public double Algorithm1Probability
		{
			get { return _Algorithm1Probability; }
			set { _Algorithm1Probability = value; }
		}

		[DataMember]
		public double Algorithm2Probability
		{
			get { return _Algorithm2Probability; }
			set { _Algorithm2Probability = value; }
		}

		[DataMember]
		public double Algorithm3Probability
		{
			get { return _Algorithm3Probability; }
			set { _Algorithm3Probability = value; }
		}

		[DataMember]
		public double VoodooAiComposite
		{
			get { return _VoodooAiComposite; }
			set { _VoodooAiComposite = value; }
		}

		[DataMember]
		public string User
		{
			get { return _User; }
			private set { _User = value; }
		}

		[DataMember]
		public int UserManuallyAllowed
		{
			get { return _UserManuallyAllowed; }
			set { _UserManuallyAllowed = value; }
		}

		[DataMember]
		public int UserFalsePositive
		{
			get { return _UserFalsePositive; }
			set { _UserFalsePositive = value; }
		}

		[DataMember]
		public int MachineID
		{
			get { return _MachineID; }
			set { _MachineID = value; }
		}

		[DataMember]
		public int ManualVerdict
		{
			get { return _ManualVerdict; }
			set { _ManualVerdict = value; }
		}

		[DataMember]
		public DateTime ManualVerdictDate
		{
			get { return _ManualVerdictDate; }
			private set { _ManualVerdictDate = value; }
		}

		[DataMember]
		public string MalwareAnalyst
		{
			get { return _MalwareAnalyst; }
			set { _MalwareAnalyst = value; }
		}
		#endregion

		#region IDisposable
		public void Dispose()
		{
			Dispose(true);
		}

		/// <summary>
		/// Set by the first Dispose call, so later calls return at once.
		/// </summary>
		private bool _AlreadyDisposed = false;
		// Protected implementation of Dispose pattern. 
		protected virtual void Dispose(bool disposing)
		{
			if (_AlreadyDisposed)
				return;

			_AlreadyDisposed = true;
		}
		#endregion IDisposable
	}
}
