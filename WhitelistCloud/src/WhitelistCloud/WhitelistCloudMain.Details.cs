/*
 * Fills the details view from a grid row and finds the stored record for a file. A row click, or
 * the first-row display, reads cells 0–6 and splits cell 3 on '|' to get the signer and a signed
 * flag. It then sets labels and colours, builds currentEntry, and shows the manage button only
 * when the database lists that hash and size. FindOrFetchEntry resolves an entry in a fixed order:
 * system files first, then the SQL lookup in LoadEntryFromDatabase, then an upload through
 * IsListedRemotely followed by polling. GetVerdictText turns scan flags and an override into
 * display text, and UpdateViewState picks the visible panel by viewMode.
 */
using System;
using System.Data.SqlClient;
using System.Drawing;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Newtonsoft.Json.Linq;

namespace WhitelistCloud
{
	public partial class WhitelistCloudMain : Form
	{
		/// <summary>
		/// Header clicks (row −1) and any click while scanProgress is above zero are ignored. Only
		/// columns 0, 4 and 6 open the details.
		/// </summary>
		private void OnGridCellClick(object sender, DataGridViewCellMouseEventArgs args)
		{
			if (args.RowIndex == -1 || scanProgress > 0)
			{
				return;
			}
			if (args.ColumnIndex == 0 || args.ColumnIndex == 4 || args.ColumnIndex == 6)
			{
				bool isListed = false;
				// Cells 0–6 of the row must all hold values, because ToString is called on each of
				// them.
				if (WhitelistGrid[6, args.RowIndex].Value.ToString() == StringTable.Get("", 4))
				{
					isListed = true;
				}
				string fileName = WhitelistGrid[0, args.RowIndex].Value.ToString();
				string filePath = WhitelistGrid[1, args.RowIndex].Value.ToString();
				string hash = WhitelistGrid[2, args.RowIndex].Value.ToString();
				// Cell 5 holds the raw byte count and cell 4 the formatted MB text, as
				// RefreshEntryGrid fills them. The size is therefore read from cell 5.
				long fileSize = Convert.ToInt64(WhitelistGrid[5, args.RowIndex].Value);
				string details = WhitelistGrid[3, args.RowIndex].Value.ToString();
				string signer = StringTable.Get("", 0);
				bool isSigned = false;
				// Part 1 of cell 3 is the signer and part 3 the signed flag; for example,
				// "x|Signer|true|false" gives signer "Signer" and isSigned false. With fewer than
				// two parts the default signer string stays. Parts 2 and 3 must parse as booleans
				// when present, or Convert.ToBoolean throws a FormatException.
				if (!string.IsNullOrEmpty(details))
				{
					string[] parts = details.Split(new char[1] { '|' });
					if (parts.Length > 1)
					{
						signer = parts[1];
					}
					if (parts.Length > 2)
					{
						Convert.ToBoolean(parts[2]);
					}
					if (parts.Length > 3)
					{
						isSigned = Convert.ToBoolean(parts[3]);
					}
				}
				// Colours are reset first so that the conditional overrides below start from the
				// same state on every click.
				FilterLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 1));
				TotalLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 0));
				SpeedLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 0));
				CountLabel.Text = StringTable.Get("", 2) + fileName;
				TargetLabel.Text = filePath;
				SourceLabel.Text = hash;
				VersionLabel.Text = StringTable.Get("", 2) + WhitelistGrid[4, args.RowIndex].Value.ToString();
				FilterLabel.Text = signer;
				if (signer == StringTable.Get("", 4))
				{
					TotalLabel.Text = StringTable.Get("", 8);
				}
				else
				{
					TotalLabel.Text = Convert.ToString(isSigned);
				}
				SpeedLabel.Text = WhitelistGrid[6, args.RowIndex].Value.ToString();
				if (FilterLabel.Text != StringTable.Get("", 2))
				{
					FilterLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 1));
				}
				if (isSigned)
				{
					TotalLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 8));
				}
				if (SpeedLabel.Text == StringTable.Get("", 1))
				{
					SpeedLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 6));
				}
				// isListed sets the button text and colour. It also sets the new entry's fourth
				// argument and the two arguments after the machine id: 0, −1, −1 for listed rows
				// and 1, 1, 1 otherwise. Every score argument is −1 and the date is default.
				if (isListed)
				{
					ManageButton.Text = StringTable.Get("", 2);
					ManageButton.BackColor = ColorTranslator.FromHtml(StringTable.Get("", 6));
					currentEntry = new FileEntry(DateTime.Now, 1, 0, 0, fileName, filePath, hash, details, (ulong)fileSize, -1, -1.0, -1.0, -1.0, -1.0, AppConfig.MachineId, -1, -1, 0, 0, default(DateTime), null);
				}
				else
				{
					ManageButton.Text = StringTable.Get("", 6);
					ManageButton.BackColor = ColorTranslator.FromHtml(StringTable.Get("", 3));
					currentEntry = new FileEntry(DateTime.Now, 1, 0, 1, fileName, filePath, hash, details, (ulong)fileSize, -1, -1.0, -1.0, -1.0, -1.0, AppConfig.MachineId, 1, 1, 0, 0, default(DateTime), null);
				}
				// The button is shown only when the database holds this exact hash and byte size,
				// so the same path with different content gets no button.
				if (AppConfig.Database.IsWhitelisted(hash, fileSize))
				{
					ManageButton.Visible = true;
				}
				else
				{
					ManageButton.Visible = false;
				}
				MessageLabel.Visible = false;
				DetailsPanel.BringToFront();
				DetailsPanel.Focus();
				// The first visible row is saved so UpdateViewState can scroll back after the grid
				// is rebuilt.
				scrollRowIndex = WhitelistGrid.FirstDisplayedScrollingRowIndex;
			}
		}

		/// <summary>
		/// Fills the labels the same way as OnGridCellClick but for row 0, using other string
		/// indices. On an empty grid no labels change, but the panel switching below still runs.
		/// </summary>
		private void ShowFirstRowDetails()
		{
			if (WhitelistGrid.RowCount > 0)
			{
				bool isListed = false;
				if (WhitelistGrid[6, 0].Value.ToString() == StringTable.Get("", 7))
				{
					isListed = true;
				}
				string fileName = WhitelistGrid[0, 0].Value.ToString();
				string filePath = WhitelistGrid[1, 0].Value.ToString();
				string hash = WhitelistGrid[2, 0].Value.ToString();
				long fileSize = Convert.ToInt64(WhitelistGrid[5, 0].Value);
				string details = WhitelistGrid[3, 0].Value.ToString();
				string signer = StringTable.Get("", 4);
				bool isSigned = false;
				if (!string.IsNullOrEmpty(details))
				{
					string[] parts = details.Split(new char[1] { '|' });
					if (parts.Length > 1)
					{
						signer = parts[1];
					}
					if (parts.Length > 2)
					{
						Convert.ToBoolean(parts[2]);
					}
					if (parts.Length > 3)
					{
						isSigned = Convert.ToBoolean(parts[3]);
					}
				}
				FilterLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 7));
				TotalLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 8));
				SpeedLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 4));
				CountLabel.Text = StringTable.Get("", 2) + WhitelistGrid[0, 0].Value.ToString();
				TargetLabel.Text = WhitelistGrid[1, 0].Value.ToString();
				SourceLabel.Text = WhitelistGrid[2, 0].Value.ToString();
				VersionLabel.Text = StringTable.Get("", 2) + WhitelistGrid[4, 0].Value.ToString();
				FilterLabel.Text = signer;
				if (signer == StringTable.Get("", 7))
				{
					TotalLabel.Text = StringTable.Get("", 3);
				}
				else
				{
					TotalLabel.Text = Convert.ToString(isSigned);
				}
				SpeedLabel.Text = WhitelistGrid[6, 0].Value.ToString();
				if (FilterLabel.Text != StringTable.Get("", 5))
				{
					FilterLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 1));
				}
				if (isSigned)
				{
					TotalLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 1));
				}
				if (SpeedLabel.Text == StringTable.Get("", 6))
				{
					SpeedLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 6));
				}
				if (isListed)
				{
					ManageButton.Text = StringTable.Get("", 7);
					ManageButton.BackColor = ColorTranslator.FromHtml(StringTable.Get("", 2));
					currentEntry = new FileEntry(DateTime.Now, 1, 0, 0, fileName, filePath, hash, details, (ulong)fileSize, -1, -1.0, -1.0, -1.0, -1.0, AppConfig.MachineId, -1, -1, 0, 0, default(DateTime), null);
				}
				else
				{
					ManageButton.Text = StringTable.Get("", 5);
					ManageButton.BackColor = ColorTranslator.FromHtml(StringTable.Get("", 3));
					currentEntry = new FileEntry(DateTime.Now, 1, 0, 1, fileName, filePath, hash, details, (ulong)fileSize, -1, -1.0, -1.0, -1.0, -1.0, AppConfig.MachineId, 1, 1, 0, 0, default(DateTime), null);
				}
				if (AppConfig.Database.IsWhitelisted(hash, fileSize))
				{
					ManageButton.Visible = true;
				}
				else
				{
					ManageButton.Visible = false;
				}
			}
			// With exactly one row, the details panel is raised and, in viewMode 3, the entry view
			// is reloaded. With any other count, including zero, the login panel is hidden, raised
			// and shown again, ending with the details panel above it.
			if (WhitelistGrid.Rows.Count == 1)
			{
				MessageLabel.Visible = false;
				DetailsPanel.BringToFront();
				DetailsPanel.Focus();
				ProgressPanel.SendToBack();
				if (viewMode == 3)
				{
					RefreshEntryView(false);
				}
			}
			else
			{
				LoginPanel.Visible = false;
				LoginPanel.BringToFront();
				ProgressPanel.SendToBack();
				MessageLabel.Visible = false;
				DetailsPanel.BringToFront();
				LoginPanel.Visible = true;
				DetailsPanel.Focus();
			}
		}

		private void UpdateViewState()
		{
			// The details panel and the message are hidden even when a running scan makes the
			// method return early.
			DetailsPanel.SendToBack();
			MessageLabel.Visible = false;
			if (scanProgress > 0)
			{
				return;
			}
			// In viewMode 2 with autoLoad, pending database items reload the view with true; with
			// none pending, the footer is raised. Without autoLoad, the footer is raised only when
			// the grid has fewer than two rows.
			if (viewMode == 2)
			{
				if (autoLoad)
				{
					if (AppConfig.Database.GetPendingCount() > 0)
					{
						RefreshEntryView(true);
					}
					else
					{
						FooterPanel.BringToFront();
					}
				}
				else if (WhitelistGrid.RowCount < 2)
				{
					FooterPanel.BringToFront();
				}
			}
			else if (viewMode == 3)
			{
				// The filter is reapplied only when the box holds text other than one fixed
				// string; otherwise the whole view is reloaded.
				if (UserNameTextBox.Text.Length > 0 && UserNameTextBox.Text != StringTable.Get("", 5))
				{
					ApplyFilter();
				}
				else
				{
					RefreshEntryView(false);
				}
				// The saved index is applied only if it still falls inside the rebuilt grid, which
				// may have shrunk. A saved −1 is skipped as well.
				if (scrollRowIndex >= 0 && scrollRowIndex < WhitelistGrid.RowCount)
					WhitelistGrid.FirstDisplayedScrollingRowIndex = scrollRowIndex;
			}
			RefreshLayout();
		}

		/// <summary>
		/// Returns a new entry or null. Null comes from an entry over the size limit, an upload
		/// whose hash does not match, 300 empty polls, or any exception. The database check runs
		/// before the upload, so a file already known never leaves the machine.
		/// </summary>
		private FileEntry FindOrFetchEntry(FileEntry entry, int stage)
		{
			FileEntry result = null;
			ForegroundRequest request = new ForegroundRequest();
			request.Stage = stage;
			request.Owner = this;
			try
			{
				// The non-short-circuit | always calls IsValidWindowsSystemFile, even when the
				// path prefix already matches. Either case returns a fixed entry with no database
				// or network access.
				if (cloudClient.IsValidWindowsSystemFile(entry.GetFilePath()) | entry.GetFilePath().StartsWith(StringTable.Get("", 7)))
				{
					return new FileEntry(DateTime.Now, 1, 0, 1, entry.GetFileName(), entry.GetFilePath(), entry.GetHash(), StringTable.Get("", 5), entry.GetFileSize(), -1, -1.0, -1.0, -1.0, -1.0, AppConfig.MachineId, 0, 0, 0, 0, default(DateTime), null);
				}
				// The stored record is disposed when the using block ends, so its values are
				// copied into a fresh entry. That entry keeps the caller's name, path and two user
				// fields.
				using (FileEntry stored = LoadEntryFromDatabase(entry.GetHash(), (long)entry.GetFileSize()))
				{
					if (stored != null)
					{
						return new FileEntry(stored.GetTimestamp(), stored.GetScanned(), stored.GetDetected(), stored.GetSuspicious(), entry.GetFileName(), entry.GetFilePath(), stored.GetHash(), stored.GetDetails(), stored.GetFileSize(), stored.GetScore(), stored.GetMetric1(), stored.GetMetric2(), stored.GetMetric3(), stored.GetMetric4(), AppConfig.MachineId, entry.GetStatus(), entry.GetVerdictOverride(), stored.GetExtraFlag1(), stored.GetExtraFlag2(), stored.GetUpdatedAt(), stored.GetComment());
					}
					// Files above AppConfig.MaxUploadSize are never uploaded and give null.
					if ((decimal)entry.GetFileSize() > (decimal)AppConfig.MaxUploadSize)
					{
						return null;
					}
					// The loop below sleeps, so this method must run off the UI thread for the
					// form to stay responsive. BeginInvoke posts the request to the UI thread
					// without waiting.
					BeginInvoke(new MethodInvoker(request.BringToFrontIfReady));
					if (IsListedRemotely(entry.GetFilePath(), entry.GetHash()))
					{
						// After a matching upload, the database is polled once a second, up to 300
						// times (about five minutes). This copy takes the user fields from the
						// stored record rather than from the caller.
						for (int attempt = 0; attempt < 300; attempt++)
						{
							using (FileEntry uploaded = LoadEntryFromDatabase(entry.GetHash(), (long)entry.GetFileSize()))
							{
								if (uploaded == null)
								{
									Thread.Sleep(1000);
								}
								else
								{
									return new FileEntry(uploaded.GetTimestamp(), uploaded.GetScanned(), uploaded.GetDetected(), uploaded.GetSuspicious(), entry.GetFileName(), entry.GetFilePath(), uploaded.GetHash(), uploaded.GetDetails(), uploaded.GetFileSize(), uploaded.GetScore(), uploaded.GetMetric1(), uploaded.GetMetric2(), uploaded.GetMetric3(), uploaded.GetMetric4(), AppConfig.MachineId, uploaded.GetStatus(), uploaded.GetVerdictOverride(), uploaded.GetExtraFlag1(), uploaded.GetExtraFlag2(), uploaded.GetUpdatedAt(), uploaded.GetComment());
								}
							}
						}
					}
					result = null;
				}
			}
			catch (Exception ex)
			{
				DeveloperLog.LogError(StringTable.Get("", 5) + ex.Message + StringTable.Get("", 6) + ex.StackTrace);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Precedence works as follows. An unscanned entry returns string 7 at once. Otherwise the
		/// result starts as string 8 and becomes string 7 when detected or suspicious is non-zero.
		/// Then an override of 1 forces string 8 and −1 forces string 7. For example, scanned 1,
		/// detected 1, override 1 gives string 8.
		/// </summary>
		private string GetVerdictText(FileEntry entry)
		{
			if (!Convert.ToBoolean(entry.GetScanned()))
			{
				return StringTable.Get("", 7);
			}
			string result = StringTable.Get("", 8);
			// The two ints are OR-ed bitwise, so any non-zero value counts; for example, 0 | 2 =
			// 2, which is true.
			if (Convert.ToBoolean(entry.GetDetected() | entry.GetSuspicious()))
			{
				result = StringTable.Get("", 7);
			}
			if (entry.GetVerdictOverride() == 1)
			{
				result = StringTable.Get("", 8);
			}
			if (entry.GetVerdictOverride() == -1)
			{
				result = StringTable.Get("", 7);
			}
			return result;
		}

		/// <summary>
		/// Uploads the file and compares one JSON field of the reply with expectedHash using
		/// case-sensitive ordinal Equals. An empty upload URL, a mismatch or any exception gives
		/// false.
		/// </summary>
		private bool IsListedRemotely(string filePath, string expectedHash)
		{
			bool result = false;
			try
			{
				string uploadServerApi = ServiceEndpoints.GetUploadUrl();
				if (string.IsNullOrEmpty(uploadServerApi))
				{
					return false;
				}
				using (TimeoutWebClient client = new TimeoutWebClient(300000))
				{
					byte[] bytes = client.UploadFile(new Uri(uploadServerApi), filePath);
					// If the field is missing, the JObject indexer returns null and ToString
					// throws. The catch turns that into false.
					string remoteHash = JObject.Parse(Encoding.UTF8.GetString(bytes))[StringTable.Get("", 4)].ToString();
					if (expectedHash.Equals(remoteHash))
					{
						result = true;
					}
					else
					{
						result = false;
					}
				}
			}
			catch (Exception ex)
			{
				DeveloperLog.LogError(StringTable.Get("", 8) + filePath + Environment.NewLine + ex.Message + StringTable.Get("", 6) + ex.StackTrace);
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Binds hash and size to a query built around AppConfig.TableName and reads only the first
		/// row. Columns 0–20 are mapped by position, so the select must return them in this order
		/// and with these types, and none may be NULL. Only SqlException is caught and turned into
		/// null; other exceptions reach the caller.
		/// </summary>
		private FileEntry LoadEntryFromDatabase(string hash, long fileSize)
		{
			FileEntry result = null;
			try
			{
				using (SqlConnection connection = new SqlConnection(AppConfig.ConnectionString))
				using (SqlCommand command = new SqlCommand(StringTable.Get("", 1) + AppConfig.TableName + StringTable.Get("", 5), connection))
				{
					command.Connection = connection;
					connection.Open();
					command.Parameters.AddWithValue(StringTable.Get("", 4), hash);
					command.Parameters.AddWithValue(StringTable.Get("", 2), fileSize);
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.HasRows)
						{
							if (reader.Read())
							{
								result = new FileEntry(reader.GetDateTime(0), reader.GetInt32(1), reader.GetInt32(2), reader.GetInt32(3), reader.GetString(4), reader.GetString(5), reader.GetString(6), reader.GetString(7), (ulong)reader.GetInt64(8), reader.GetInt32(9), reader.GetDouble(10), reader.GetDouble(11), reader.GetDouble(12), reader.GetDouble(13), reader.GetString(14), reader.GetInt32(15), reader.GetInt32(16), reader.GetInt32(17), reader.GetInt32(18), reader.GetDateTime(19), reader.GetString(20));
							}
						}
						else
						{
							result = null;
						}
					}
				}
			}
			catch (SqlException ex)
			{
				DeveloperLog.LogError(StringTable.Get("", 7) + ex.Message + StringTable.Get("", 3) + ex.StackTrace);
				result = null;
			}
			return result;
		}
	}
}
