using System;
using System.Collections;
using System.Data;
using System.Data.Common;
using OleDbStandIn;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Qualevia.Allgemein.DB
{
	public partial class BPDBEngine
	{
		/// <summary>
		/// The static constructor treats any DB_Mode value of DBSERVER_MSSQL or higher as server
		/// mode. Speichern's server-only column handling (VID, year-1 dates, booleans) runs only
		/// when the mode equals DBSERVER_MSSQL exactly.
		/// </summary>
		public const long DBACCESS = 1L;

		public const long DBSERVER_MSSQL = 2L;

		/// <summary>
		/// Set once in the static constructor and not changed in the code here, so every caller in
		/// the process sees the same mode.
		/// </summary>
		private static long DBMode;

		private static string serverConnectionString;

		private static OleDbConnection GlobalConnection;

		private static string accessConnectionString;

		/// <summary>
		/// Speichern checks whether its select text ends with this always-false condition. If it
		/// does and the table has an auto-increment column, the new value is read back with a MAX
		/// query instead of by re-running the select.
		/// </summary>
		private const string FalseWHEREClause = "0 = 1";

		/// <summary>
		/// Every field of this class is static, so these values are shared by all callers in the
		/// process rather than held per object.
		/// </summary>
		private static string mvarFelder;

		private static string mvarTabellen;

		private static string mvarBedingungen;

		private static string mvarSortierung;

		private static string mvarGruppierung;

		private static string mvarWerte;

		private static string mvarIntoTabellen;

		private static string mvarInDatenbank;

		private static string mvarJoins;

		private static string mvarOutFelder;

		private static string mvarOutTabellen;

		private static string mvarOutBedingungen;

		private static string mvarOutSortierung;

		private static string mvarOutGruppierung;

		private static string mvarOutWerte;

		private static string mvarOutIntoTabellen;

		private static string mvarOutInDatenbank;

		private static string mvarOutJoins;

		private static string mvarUsedVIDs;

		private static string mvarOutInDatenbankVID;

		private static string mvarName;

		private static bool mvarIsTemp;

		private static bool mvarIsStruktur;

		private static long mvarTyp;

		private static string sAlterTableName;

		private static string sCols;

		private static string sFirstTable;

		private static bool nowrap;

		private const string TempTablePref = "";

		private const string LiteralEnclosing = "°°";

		private static Collection Literals;

		/// <summary>
		/// Runs once before the class is first used; it reads the mode and connection settings from
		/// the ini section "Allg-Opts".
		/// </summary>
		static BPDBEngine()
		{
			string Section = "Allg-Opts";
			string Key = "DB_Mode";
			// DBACCESS is passed as the default argument of the ini lookup, and the returned text
			// is converted to long.
			BPDBEngine.DBMode = Conversions.ToLong(ModBpIniNET.Bechwin_Eintrag(ref Section, ref Key, DBACCESS).ToString());
			bool bServerMode = BPDBEngine.DBMode >= DBSERVER_MSSQL;
			Section = "Allg-Opts";
			Key = "DB_Connectionstring";
			// Interaction.IIf evaluates both branches, so the "DB_Connectionstring" entry is read
			// in every mode. Its value is kept only when bServerMode is true; otherwise the field
			// is the empty string.
			BPDBEngine.serverConnectionString = Conversions.ToString(Interaction.IIf(bServerMode, ModBpIniNET.Bechwin_Eintrag(ref Section, ref Key, "").ToString(), ""));
			BPDBEngine.GlobalConnection = BPDBEngine.getServerConnection();
			BPDBEngine.accessConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=ACTUAL_ACCESS_DB_NAME;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;";
			BPDBEngine.Literals = null;
		}

		public static long GETDBMode()
		{
			return BPDBEngine.DBMode;
		}

		/// <summary>
		/// Saves one object as one table row. It fills a DataSet with the select for that object's
		/// record. If exactly one row comes back it is overwritten; otherwise a new row is
		/// appended. The adapter then writes the row, and any auto-increment value is copied back
		/// into the object by reflection.
		/// </summary>
		public static void Speichern(SingleDBObj parDBObj)
		{
			// The same set of DBFieldProp entries is used both to create a missing table and to
			// fill the row's columns.
			Hashtable dBFieldPropsCol = BPDBEngine.getDBFieldPropsCol(parDBObj);
			ICollection values = dBFieldPropsCol.Values;
			string sSQL = BPDBEngine.getSQLSelectForOneRecord(parDBObj, dBFieldPropsCol);
			int iVID = 0;
			// getConnection fills iVID with a VID. In server mode it is used to rewrite the SQL and
			// is stored in the VID column.
			OleDbConnection connection = BPDBEngine.getConnection(parDBObj.FullDatabaseName, ref iVID);
			clsMistAusWrapper ocMSWrapper = new clsMistAusWrapper
			{
				VID = iVID
			};
			// The wrapper receives the VID before it rewrites the select, so the rewritten SQL can
			// use it.
			sSQL = ocMSWrapper.ModifySQLForServer(sSQL);
			OleDbCommand selectCommand = new OleDbCommand(sSQL, connection);
			DataSet dataSet = new DataSet();
			OleDbDataAdapter oleDbDataAdapter = new OleDbDataAdapter(selectCommand);
			OleDbCommandBuilder oleDbCommandBuilder = new OleDbCommandBuilder(oleDbDataAdapter);
			// Bracket quoting is applied to column names in the insert, update and delete
			// statements the builder generates.
			oleDbCommandBuilder.QuotePrefix = "[";
			oleDbCommandBuilder.QuoteSuffix = "]";
			// Opening the connection explicitly makes the adapter leave it open after Fill and
			// Update. The reader in the finally block needs it to be open.
			BPDBEngine.OpenConnection(connection);
			try
			{
				oleDbDataAdapter.Fill(dataSet);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				// In Access mode, a failed select leads to a table check. If the table is missing,
				// it is created and the whole save starts over once. If the table exists, the
				// failure is shown and the method returns without saving. In any other mode the
				// failure is shown and the method returns.
				if (BPDBEngine.DBMode == DBACCESS)
				{
					if (!BPDBEngine.TableExist(parDBObj.FullDatabaseName, parDBObj.TabellenName))
					{
						try
						{
							// Closed before the table is created and Speichern is called again
							// from the start, which obtains and opens a connection of its own.
							connection.Close();
							BPDBEngine.CreateTable(parDBObj.FullDatabaseName, parDBObj.TabellenName, values);
							BPDBEngine.Speichern(parDBObj);
							ProjectData.ClearProjectError();
							return;
						}
						catch (Exception ex3)
						{
							ProjectData.SetProjectError(ex3);
							Interaction.MsgBox(ex3.ToString());
							Interaction.MsgBox(string.Concat(new string[]
							{
								"BPDBEngine.Speichern: Table '",
								parDBObj.TabellenName,
								"' von Datenbank '",
								parDBObj.FullDatabaseName,
								"' konnte nicht angelegt werden."
							}), MsgBoxStyle.SystemModal, "ACCESS-Version");
							ProjectData.ClearProjectError();
						}
					}
					else
					{
						Interaction.MsgBox(string.Concat(new string[]
						{
							"BPDBEngine.Speichern: Tabelle'",
							parDBObj.TabellenName,
							"' von Datenbank '",
							parDBObj.FullDatabaseName,
							"' SQL '",
							sSQL,
							"' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!"
						}), MsgBoxStyle.SystemModal, "ACCESS-Version");
						ProjectData.ClearProjectError();
						return;
					}
				}
				else
				{
					Interaction.MsgBox(string.Concat(new string[]
					{
						"BPDBEngine.Speichern: Tabelle'",
						parDBObj.TabellenName,
						"' von Datenbank '",
						parDBObj.FullDatabaseName,
						"' SQL '",
						sSQL,
						"' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!"
					}), MsgBoxStyle.SystemModal, "SERVER-Version");
					ProjectData.ClearProjectError();
					return;
				}
				ProjectData.ClearProjectError();
			}
			DataTable dataTable = dataSet.Tables[0];
			Type type = parDBObj.GetType();
			string sFieldName = "";
			string sAutoIncFieldName = "";
			// Exactly one row means the record exists, so its fields are overwritten and the
			// rewritten commands update it. Zero rows, or more than one, take the branch that
			// appends a new row.
			if (dataTable.Rows.Count == 1)
			{
				// Replaces the WHERE conditions the builder generated for update and delete with
				// the WHERE clause of the select that found this row.
				BPDBEngine.Workaround_ADO_mit_ACCESS(oleDbCommandBuilder, selectCommand, parDBObj.TabellenName);
				DataRow dataRow = dataTable.Rows[0];
				// The exclusion list takes precedence: the take list is consulted only when the
				// exclusion list is null or empty. Field names are uppercased before lookup. For
				// example, with exclusions {"NAME"} a field "Name" is skipped, and any take list
				// is ignored.
				bool bUseCollOfExcludedFieldNames = parDBObj.CollOfExcludedFieldNames != null;
				if (bUseCollOfExcludedFieldNames)
				{
					bUseCollOfExcludedFieldNames = (parDBObj.CollOfExcludedFieldNames.Count > 0);
				}
				bool bUseCollOfTakeFieldNames = false;
				if (!bUseCollOfExcludedFieldNames)
				{
					bUseCollOfTakeFieldNames = (parDBObj.CollOfTakeFieldNames != null);
					if (bUseCollOfTakeFieldNames)
					{
						bUseCollOfTakeFieldNames = (parDBObj.CollOfTakeFieldNames.Count > 0);
					}
				}
				foreach (DBFieldProp dBFieldProp in values)
				{
					try
					{
						sFieldName = dBFieldProp.Name;
						if (!bUseCollOfExcludedFieldNames || !parDBObj.CollOfExcludedFieldNames.Contains(sFieldName.ToUpper()))
						{
							if (!bUseCollOfTakeFieldNames || parDBObj.CollOfTakeFieldNames.Contains(sFieldName.ToUpper()))
							{
								object objectValue = RuntimeHelpers.GetObjectValue(dBFieldProp.Value);
								byte[] valueBLOB = dBFieldProp.ValueBLOB;
								// Auto-increment columns are never written. Their name is
								// remembered so the value can be read back after Update; if there
								// are several, the last one seen wins.
								if (!dBFieldProp.IsAutoIncrement)
								{
									if (dBFieldProp.IsBLOB)
									{
										dataRow[sFieldName] = valueBLOB;
									}
									else
									{
										try
										{
											bool bNormal = true;
											if (BPDBEngine.DBMode == DBSERVER_MSSQL)
											{
												// In this mode the VID column always receives the
												// VID from getConnection, regardless of the object's
												// own value.
												if (Operators.CompareString(sFieldName.ToUpper(), "VID".ToUpper(), false) == 0)
												{
													dataRow[sFieldName] = iVID;
													bNormal = false;
												}
												else if (objectValue != null)
												{
													Type valueType = objectValue.GetType();
													// A DateTime whose year is 1, as in
													// default(DateTime), is not written, so the column
													// keeps its fetched value (or stays empty for a new
													// row). The exception is AKTUALISIERUNG, which gets
													// the current time, also stored back into the
													// object.
													if (valueType.Equals(typeof(DateTime)) && Conversions.ToDate(objectValue).Year == 1)
													{
														if (Operators.CompareString(sFieldName.ToUpper(), "AKTUALISIERUNG", false) == 0)
														{
															DateTime dateTime = DateTime.Now;
															dataRow[sFieldName] = dateTime;
															type.GetProperty(sFieldName).SetValue(parDBObj, dateTime, null);
														}
														bNormal = false;
													}
													// Booleans are stored as -1 for true and 0 for false
													// rather than as a bool value.
													if (valueType.Equals(typeof(bool)))
													{
														if (Conversions.ToBoolean(objectValue))
														{
															dataRow[sFieldName] = -1;
														}
														else
														{
															dataRow[sFieldName] = 0;
														}
														bNormal = false;
													}
												}
											}
											if (bNormal)
											{
												bool bAktualisierungGesetzt = false;
												// An AKTUALISIERUNG field holding a DateTime always
												// receives the current time, whatever value it
												// carried. The same time is set on the object's
												// property, so object and row match after the save.
												if (Operators.CompareString(sFieldName.ToUpper(), "AKTUALISIERUNG", false) == 0 && objectValue != null && objectValue.GetType().Equals(typeof(DateTime)))
												{
													DateTime dateTime2 = DateTime.Now;
													dataRow[sFieldName] = dateTime2;
													type.GetProperty(sFieldName).SetValue(parDBObj, dateTime2, null);
													bAktualisierungGesetzt = true;
												}
												if (!bAktualisierungGesetzt)
												{
													// On this update path a null value is written as
													// DBNull.Value.
													dataRow[sFieldName] = (objectValue == null) ? DBNull.Value : RuntimeHelpers.GetObjectValue(objectValue);
												}
											}
										}
										catch (Exception ex5)
										{
											ProjectData.SetProjectError(ex5);
											// A failing field does not stop the save: the
											// remaining fields are still processed. A message
											// appears only when bIstEntwicklungNET returns true.
											if (FunktionenNET.bIstEntwicklungNET())
											{
												Interaction.MsgBox(string.Concat(new string[]
												{
													"Speichern -> Feld: '",
													sFieldName,
													"' nicht in Tabelle: '",
													parDBObj.TabellenName,
													"' von Datenbank: '",
													parDBObj.FullDatabaseName,
													"' vorhanden oder Zuweisung von Wert: ",
													Conversions.ToString(Interaction.IIf(objectValue == null, "Nothing", objectValue.ToString())),
													" hat Exception ausgelöst!\r\n",
													ex5.Message
												}), MsgBoxStyle.OkOnly, null);
											}
											ProjectData.ClearProjectError();
										}
									}
								}
								else
								{
									sAutoIncFieldName = sFieldName;
								}
							}
						}
					}
					catch (Exception ex7)
					{
						// Errors outside the inner try, such as in the name filters, are shown to
						// the user, and the loop continues with the next field.
						ProjectData.SetProjectError(ex7);
						Interaction.MsgBox(ex7.Message, MsgBoxStyle.OkOnly, null);
						ProjectData.ClearProjectError();
					}
				}
			}
			else
			{
				// For a new row the command rewrite is applied only to the TEXTE table; other
				// tables keep the commands generated by the builder.
				if (Operators.CompareString(parDBObj.TabellenName.ToUpper(), "TEXTE".ToUpper(), false) == 0)
				{
					BPDBEngine.Workaround_ADO_mit_ACCESS(oleDbCommandBuilder, selectCommand, parDBObj.TabellenName);
				}
				DataRow dataRow = dataTable.NewRow();
				bool bUseCollOfExcludedFieldNames = parDBObj.CollOfExcludedFieldNames != null;
				if (bUseCollOfExcludedFieldNames)
				{
					bUseCollOfExcludedFieldNames = (parDBObj.CollOfExcludedFieldNames.Count > 0);
				}
				bool bUseCollOfTakeFieldNames = false;
				if (!bUseCollOfExcludedFieldNames)
				{
					bUseCollOfTakeFieldNames = (parDBObj.CollOfTakeFieldNames != null);
					if (bUseCollOfTakeFieldNames)
					{
						bUseCollOfTakeFieldNames = (parDBObj.CollOfTakeFieldNames.Count > 0);
					}
				}
				foreach (DBFieldProp dBFieldProp2 in values)
				{
					try
					{
						sFieldName = dBFieldProp2.Name;
						if (!bUseCollOfExcludedFieldNames || !parDBObj.CollOfExcludedFieldNames.Contains(sFieldName.ToUpper()))
						{
							if (!bUseCollOfTakeFieldNames || parDBObj.CollOfTakeFieldNames.Contains(sFieldName.ToUpper()))
							{
								object objectValue = RuntimeHelpers.GetObjectValue(dBFieldProp2.Value);
								byte[] valueBLOB = dBFieldProp2.ValueBLOB;
								if (!dBFieldProp2.IsAutoIncrement)
								{
									if (dBFieldProp2.IsBLOB)
									{
										dataRow[sFieldName] = valueBLOB;
									}
									else
									{
										try
										{
											bool bNormal = true;
											if (BPDBEngine.DBMode == DBSERVER_MSSQL)
											{
												if (Operators.CompareString(sFieldName.ToUpper(), "VID".ToUpper(), false) == 0)
												{
													dataRow[sFieldName] = iVID;
													bNormal = false;
												}
												else if (objectValue != null)
												{
													Type valueType = objectValue.GetType();
													if (valueType.Equals(typeof(DateTime)) && Conversions.ToDate(objectValue).Year == 1)
													{
														if (Operators.CompareString(sFieldName.ToUpper(), "AKTUALISIERUNG", false) == 0)
														{
															DateTime dateTime3 = DateTime.Now;
															dataRow[sFieldName] = dateTime3;
															type.GetProperty(sFieldName).SetValue(parDBObj, dateTime3, null);
														}
														bNormal = false;
													}
													if (valueType.Equals(typeof(bool)))
													{
														if (Conversions.ToBoolean(objectValue))
														{
															dataRow[sFieldName] = -1;
														}
														else
														{
															dataRow[sFieldName] = 0;
														}
														bNormal = false;
													}
												}
											}
											if (bNormal)
											{
												bool bAktualisierungGesetzt = false;
												if (Operators.CompareString(sFieldName.ToUpper(), "AKTUALISIERUNG", false) == 0 && objectValue != null && objectValue.GetType().Equals(typeof(DateTime)))
												{
													DateTime dateTime4 = DateTime.Now;
													dataRow[sFieldName] = dateTime4;
													type.GetProperty(sFieldName).SetValue(parDBObj, dateTime4, null);
													bAktualisierungGesetzt = true;
												}
												if (!bAktualisierungGesetzt)
												{
													// Unlike the update path, the value is assigned here
													// without converting null to DBNull.Value.
													dataRow[sFieldName] = RuntimeHelpers.GetObjectValue(objectValue);
												}
											}
										}
										catch (Exception ex9)
										{
											ProjectData.SetProjectError(ex9);
											if (FunktionenNET.bIstEntwicklungNET())
											{
												Interaction.MsgBox(string.Concat(new string[]
												{
													"Speichern -> Feld: '",
													sFieldName,
													"' nicht in Tabelle: '",
													parDBObj.TabellenName,
													"' von Datenbank: '",
													parDBObj.FullDatabaseName,
													"' vorhanden oder Zuweisung von Wert: ",
													Conversions.ToString(Interaction.IIf(objectValue == null, "Nothing", objectValue.ToString())),
													" hat Exception ausgelöst!\r\n",
													ex9.Message
												}), MsgBoxStyle.OkOnly, null);
											}
											ProjectData.ClearProjectError();
										}
									}
								}
								else
								{
									sAutoIncFieldName = sFieldName;
								}
							}
						}
					}
					catch (Exception ex11)
					{
						// On the insert path such errors are dropped without any message.
						ProjectData.SetProjectError(ex11);
						ProjectData.ClearProjectError();
					}
				}
				// The appended row is in the Added state, so Update sends it through the insert
				// command.
				dataTable.Rows.Add(dataRow);
			}
			try
			{
				// Only a DataException is absorbed here. Any other exception propagates after the
				// finally block has run the auto-increment readback.
				oleDbDataAdapter.Update(dataTable);
			}
			catch (DataException ex13)
			{
				ProjectData.SetProjectError(ex13);
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (sSQL.EndsWith("0 = 1"))
				{
					if (Operators.CompareString(sAutoIncFieldName, "", false) != 0)
					{
						if (connection.State == ConnectionState.Open)
						{
							// Closed first because SetUpSELECT is given the database name, not
							// this connection.
							connection.Close();
						}
						// For example, auto-increment field "ID" in table "T" gives "SELECT
						// MAX(ID) AS MAXID FROM T", the largest value in the table after the
						// insert.
						string sSQL2 = "SELECT MAX(" + sAutoIncFieldName + ") AS MAXID FROM " + parDBObj.TabellenName;
						// Takes the MAXID column of the first row that SetUpSELECT returns.
						object objectValue = RuntimeHelpers.GetObjectValue(BPDBEngine.SetUpSELECT(parDBObj.FullDatabaseName, sSQL2)[0]["MAXID".ToUpper()]);
						type.GetProperty(sAutoIncFieldName).SetValue(parDBObj, RuntimeHelpers.GetObjectValue(objectValue), null);
					}
				}
				else if (Operators.CompareString(sAutoIncFieldName, "", false) != 0)
				{
					// Re-runs the original select on the still-open connection and takes the
					// auto-increment value from its first row.
					OleDbDataReader oleDbDataReader = selectCommand.ExecuteReader();
					if (oleDbDataReader.Read())
					{
						type.GetProperty(sAutoIncFieldName).SetValue(parDBObj, RuntimeHelpers.GetObjectValue(oleDbDataReader[sAutoIncFieldName]), null);
					}
				}
			}
			if (connection.State == ConnectionState.Open)
			{
				connection.Close();
			}
		}

		/// <summary>
		/// Tries to open the connection, retrying after failures. If it is still closed afterwards,
		/// it throws ExceptionOpenConnectionFailed. When the connection is already open, nothing is
		/// done.
		/// </summary>
		private static void OpenConnection(OleDbConnection parConnectionToOpen)
		{
			// attempt runs from 0 to 7, allowing up to eight open attempts. An open that throws is
			// counted as a failed attempt; the exception itself is discarded.
			int attempt = 0;
			do
			{
				if (parConnectionToOpen.State != ConnectionState.Open)
				{
					try
					{
						parConnectionToOpen.Open();
					}
					catch (Exception ex)
					{
						ProjectData.SetProjectError(ex);
						ProjectData.ClearProjectError();
					}
					if (parConnectionToOpen.State == ConnectionState.Open)
					{
						break;
					}
					// Sleep(0) only gives up the rest of the current time slice to other threads;
					// there is no fixed delay between attempts.
					Thread.Sleep(0);
				}
				attempt++;
			}
			while (attempt <= 7);
			if (parConnectionToOpen.State != ConnectionState.Open)
			{
				if (FunktionenNET.bIstEntwicklungNET())
				{
					// The connection string is included in the message only in development mode.
					Interaction.MsgBox("Connection konnte nicht hergestellt werden!!!\r\nConnectionString: \"" + parConnectionToOpen.ConnectionString + "\"", MsgBoxStyle.Critical, "Entwicklung -> BPDBEngine -> OpenConnection");
				}
				// Speichern does not catch this exception, so a save whose connection cannot be
				// opened fails with it.
				throw new ExceptionOpenConnectionFailed();
			}
		}

		/// <summary>
		/// Rebuilds the adapter's insert, update and delete commands from the builder's text and
		/// parameters. Update and delete keep only their leading part and get the select's own
		/// WHERE clause appended. For the TEXTE, Tree_Filter and Tree_Sort tables, KEY is wrapped
		/// in brackets.
		/// </summary>
		private static void Workaround_ADO_mit_ACCESS(OleDbCommandBuilder parOleDBCommandBuilder, OleDbCommand parSELECTCommand, string parTabellenName)
		{
			string commandText = parSELECTCommand.CommandText;
			OleDbConnection connection = parSELECTCommand.Connection;
			OleDbDataAdapter dataAdapter = parOleDBCommandBuilder.DataAdapter;
			// The select text must contain " WHERE " exactly, in upper case with both spaces. The
			// leading space is kept so the clause can be appended directly later.
			string sWhereClause = commandText.Substring(commandText.IndexOf(" WHERE "));
			bool bKeyTable = Operators.CompareString(parTabellenName.ToUpper(), "TEXTE".ToUpper(), false) == 0 | Operators.CompareString(parTabellenName.ToUpper(), "Tree_Filter".ToUpper(), false) == 0 | Operators.CompareString(parTabellenName.ToUpper(), "Tree_Sort".ToUpper(), false) == 0;
			if (bKeyTable && sWhereClause.ToUpper().Contains("Key".ToUpper()))
			{
				// The whole clause is uppercased, literal values included. For example, " WHERE
				// Key = 'abc'" becomes " WHERE [KEY] = 'ABC'".
				sWhereClause = sWhereClause.ToUpper();
				sWhereClause = sWhereClause.Replace("KEY =", "[KEY] =");
				sWhereClause = sWhereClause.Replace("KEY=", "[KEY]=");
				sWhereClause = sWhereClause.Replace("KEY LIKE", "[KEY] LIKE");
			}
			string sInsertSQL = parOleDBCommandBuilder.GetInsertCommand().CommandText;
			if (bKeyTable && sInsertSQL.ToUpper().Contains("Key".ToUpper()))
			{
				sInsertSQL = sInsertSQL.ToUpper();
				// These three patterns cover KEY inside the column list, standing alone between
				// spaces, and as the last column before the closing parenthesis.
				sInsertSQL = sInsertSQL.Replace("KEY,", "[KEY],");
				sInsertSQL = sInsertSQL.Replace(" KEY ", " [KEY] ");
				sInsertSQL = sInsertSQL.Replace("KEY)", "[KEY])");
			}
			// A new command gets copies of every generated insert parameter, in the same order as
			// the '?' placeholders.
			OleDbCommand insertCommand = new OleDbCommand(sInsertSQL, connection);
			foreach (OleDbParameter oleDbParameter in parOleDBCommandBuilder.GetInsertCommand().Parameters)
			{
				OleDbParameter value = new OleDbParameter(oleDbParameter.ParameterName, oleDbParameter.OleDbType, oleDbParameter.Size, oleDbParameter.Direction, oleDbParameter.IsNullable, oleDbParameter.Precision, oleDbParameter.Scale, oleDbParameter.SourceColumn, oleDbParameter.SourceVersion, RuntimeHelpers.GetObjectValue(oleDbParameter.Value));
				insertCommand.Parameters.Add(value);
			}
			string sUpdateSQL = parOleDBCommandBuilder.GetUpdateCommand().CommandText;
			// Cuts off the builder's own WHERE conditions; the select's WHERE clause replaces them
			// below.
			sUpdateSQL = sUpdateSQL.Substring(0, sUpdateSQL.IndexOf(" WHERE "));
			if (bKeyTable && sUpdateSQL.ToUpper().Contains("Key".ToUpper()))
			{
				sUpdateSQL = sUpdateSQL.ToUpper();
				sUpdateSQL = sUpdateSQL.Replace("KEY =", "[KEY] =");
				sUpdateSQL = sUpdateSQL.Replace("KEY=", "[KEY]=");
			}
			OleDbCommand updateCommand = new OleDbCommand(sUpdateSQL + sWhereClause, connection);
			// Only as many parameters are kept as there are placeholders in the SET part. For
			// example, "UPDATE T SET A = ?, B = ?" counts 2, so the first two parameters are
			// copied. The rest, which belong to the removed WHERE, are dropped.
			int paramCount = BPDBEngine.getAnzOfCharInStr(sUpdateSQL, '?');
			int paramIndex = 1;
			foreach (OleDbParameter oleDbParameter2 in parOleDBCommandBuilder.GetUpdateCommand().Parameters)
			{
				if (paramIndex > paramCount)
				{
					break;
				}
				OleDbParameter value3 = new OleDbParameter(oleDbParameter2.ParameterName, oleDbParameter2.OleDbType, oleDbParameter2.Size, oleDbParameter2.Direction, oleDbParameter2.IsNullable, oleDbParameter2.Precision, oleDbParameter2.Scale, oleDbParameter2.SourceColumn, oleDbParameter2.SourceVersion, RuntimeHelpers.GetObjectValue(oleDbParameter2.Value));
				updateCommand.Parameters.Add(value3);
				paramIndex++;
			}
			string sDeleteSQL = parOleDBCommandBuilder.GetDeleteCommand().CommandText;
			sDeleteSQL = sDeleteSQL.Substring(0, sDeleteSQL.IndexOf(" WHERE "));
			OleDbCommand deleteCommand = new OleDbCommand(sDeleteSQL + sWhereClause, connection);
			// For a text such as "DELETE FROM T" the count is 0, so no parameters are copied and
			// the select's WHERE text is the only condition.
			paramCount = BPDBEngine.getAnzOfCharInStr(sDeleteSQL, '?');
			paramIndex = 1;
			foreach (OleDbParameter oleDbParameter3 in parOleDBCommandBuilder.GetDeleteCommand().Parameters)
			{
				if (paramIndex > paramCount)
				{
					break;
				}
				OleDbParameter value2 = new OleDbParameter(oleDbParameter3.ParameterName, oleDbParameter3.OleDbType, oleDbParameter3.Size, oleDbParameter3.Direction, oleDbParameter3.IsNullable, oleDbParameter3.Precision, oleDbParameter3.Scale, oleDbParameter3.SourceColumn, oleDbParameter3.SourceVersion, RuntimeHelpers.GetObjectValue(oleDbParameter3.Value));
				deleteCommand.Parameters.Add(value2);
				paramIndex++;
			}
			// Detaching the builder first means it no longer supplies commands during Update. The
			// adapter then uses only the three commands assigned below.
			parOleDBCommandBuilder.DataAdapter = null;
			dataAdapter.InsertCommand = insertCommand;
			dataAdapter.UpdateCommand = updateCommand;
			dataAdapter.DeleteCommand = deleteCommand;
		}

		/// <summary>
		/// Counts occurrences of one character. For example, "SET A = ?, B = ?" with '?' gives 2.
		/// </summary>
		private static int getAnzOfCharInStr(string parStr, char parChar)
		{
			int anz = 0;
			char[] chars = parStr.ToCharArray();
			for (int i = 0; i < chars.Length; i++)
			{
				if (chars[i] == parChar)
				{
					anz++;
				}
			}
			return anz;
		}

		public static void Laden(SingleDBObj parDBObj)
		{
			BPDBEngine.Laden(parDBObj, false);
		}
	}
}
