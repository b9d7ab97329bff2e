/*
 * Checks, before a data row is deleted, which rows in other tables refer to it through the
 * schema's relations, and then deletes it together with the prepared follow-up statements.
 * CanDeleteDependencyData walks the key relations of the row's table, either counting the
 * referencing rows or loading them and recursing into each one. For each relation visited it
 * records one DependencyInfo in a DependencyInfos collection and sets an overall CanDelete flag.
 * DeleteDependencyData must be given that collection: inside one transaction it runs the stored
 * statements, deletes and saves the row, then commits or rolls back. CreateSqlStmnt builds all SQL
 * text from the relation's columns and the key values passed down.
 */
using Ixtelix.Core;
using Ixtelix.Data;
using Ixtelix.Entity.DBShema;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Text;


namespace Ixtelix.Data
{

	public static class CanDeleteDependencyDataHelper
	{
		/// <summary>
		/// Entry point of the check: the row's key values, keyed by field name, start the recursion
		/// at level 1, and the returned collection carries both the per-relation details and the
		/// overall verdict in CanDelete.
		/// </summary>
		public static DependencyInfos CanDeleteDependencyData(IDataRowObject dataRowObj)
		{
			if (dataRowObj == null)
                throw new ArgumentNullException(nameof(dataRowObj));
			if (dataRowObj.DataSet == null)
                throw new ArgumentNullException("DataRowobj.DataSet");

			DependencyInfos depInfos = new DependencyInfos();

			var pkValues = dataRowObj.GetPkValuesWithFldName();

			depInfos.CanDelete = CanDeleteDependencyData(dataRowObj.DataSet, dataRowObj.GetType().GetDBTableName(), pkValues, 1, depInfos);

			return depInfos;
		}

		/// <summary>
		/// Expects the collection returned by CanDeleteDependencyData for the same row. Returns
		/// false only when saving the deleted row fails; a failing statement or any other exception
		/// rolls back and is rethrown wrapped in InvalidOperationException.
		/// </summary>
		public static bool DeleteDependencyData(IDataRowObject dataRowObj, DependencyInfos depInfos)
		{
			if (dataRowObj == null)
                throw new ArgumentNullException(nameof(dataRowObj));
			if (dataRowObj.DataSet == null)
                throw new ArgumentNullException("DataRowobj.DataSet");
            if (depInfos == null)
                throw new ArgumentNullException(nameof(depInfos));

			bool hasError = false;

			try
			{
				dataRowObj.DataSet.BeginTransaction();

				// Walks backwards because the check adds a relation's entry before recursing into
				// its rows, so deeper levels sit later in the list; running them first clears the
				// innermost references before the rows they point to.
				for (int i = depInfos.Count - 1; i >= 0; i--)
				{
					DependencyInfo info = depInfos[i];
					// Entries without rows or without a statement are skipped; statements exist
					// only for Keep (an UPDATE) and for actions handled by the recursive branch (a
					// DELETE).
					if (info.RowCount > 0 && !string.IsNullOrWhiteSpace(info.DelSqlStatement))
					{
						try
						{
							dataRowObj.DataSet.ExecuteNonQuery(info.DelSqlStatement, 120);
							info.Successfully = true;
						}
						catch (Exception ex)
						{
							if (!hasError)
                                hasError = true;

							info.Successfully = false;
							info.ErrorMsg = ex.Message;

							// The entry keeps the error message for the caller, and the rethrow
							// lets the outer handler roll back every statement already executed.
							throw;
						}
					}
				}

				if (!hasError)
				{
					dataRowObj.Delete();

					// A failed Save(false) becomes a rollback and a false result rather than an
					// exception.
					hasError = !dataRowObj.Save(false);

					if (!hasError)
						dataRowObj.DataSet.CommitTransaction();
					else
						dataRowObj.DataSet.RollbackTransaction();
				}
			}
			catch (Exception ex)
			{
				dataRowObj.DataSet.RollbackTransaction();

				throw new InvalidOperationException("DeleteDependencyData - Fehler beim löschen der Abhängigen Daten!", ex);
			}

			return !hasError;
		}

		/// <summary>
		/// Recursive worker: finds the table in the schema, then for every relation in which it is
		/// the key side decides, per DependencyDataAction, whether referencing rows are only
		/// counted or loaded and checked one level deeper. Returns false when a NoAction or SetNull
		/// relation has rows or a deeper call returns false; all other findings are only recorded.
		/// </summary>
		private static bool CanDeleteDependencyData(BaseDataSet dataSet, string dbPkTableName, Dictionary<string, object> pkValues, int level, DependencyInfos depInfos)
		{
			if (dataSet == null)
                throw new ArgumentNullException(nameof(dataSet));
            if (string.IsNullOrWhiteSpace(dbPkTableName))
                throw new ArgumentNullException(nameof(dbPkTableName));

			var pkTable = dataSet.DbdfVersion.Tables.Find(dbPkTableName);
			if (pkTable == null)
                throw new ArgumentException(string.Format("CanDeleteDependencyData: Die Datenbanktabelle \"{0}\" konnte im Schema nicht gefunden werden.", dbPkTableName), nameof(dbPkTableName));

			bool canDelete;
			Relations relations = pkTable.PkRelations;
			// A table that no relation references can be deleted.
			if (relations == null || relations.Count == 0)
			{
				canDelete = true;
			}
			else
			{
				canDelete = true;

				foreach (Relation rel in relations)
				{
					// Values for the relation's WHERE clause; they are read from the key table
					// when the passed keys do not match the relation's key columns.
					object[] values = GetValues(dataSet, rel, pkValues);

					switch (rel.DependencyDataAction)
					{
						case DependencyUpdateAction.NoAction:
						case DependencyUpdateAction.Delete:
						case DependencyUpdateAction.Keep:
						case DependencyUpdateAction.SetNull:
						// KeepAll keeps the rows and their foreign keys, so like Delete it is only counted.
						case DependencyUpdateAction.KeepAll:
							{
								// These actions only count rows and never recurse, so nothing
								// below this level is inspected for them.
								int anzData = CheckHasData(dataSet, rel, values);

								string updSqlStmnt = null;

								// For Keep, the UPDATE that resets the foreign key columns is
								// prepared and stored, and it does not block deletion; Delete and
								// KeepAll neither block nor get a statement.
								if (rel.DependencyDataAction == DependencyUpdateAction.Keep)
									updSqlStmnt = CreateSqlStmnt(rel, values, SqlStmntResultType.Keep);
								else if (rel.DependencyDataAction == DependencyUpdateAction.NoAction)
								{
									if (anzData > 0) canDelete = false;
								}
								else if (rel.DependencyDataAction == DependencyUpdateAction.SetNull && anzData > 0)
									canDelete = false;

								// The statement argument holds the UPDATE for Keep and null for
								// the other counted actions.
								var info = new DependencyInfo(rel.FkTable.Name, rel.FkTable.Caption, rel.GetColumnInfo(false, true), anzData, rel.DependencyDataAction, updSqlStmnt, level);
								depInfos.Add(info);

								break;
							}
						default:
							{
								// Actions not listed above load the primary key columns of the
								// referencing rows so each row can be checked in turn.
								var rows = GetRows(dataSet, rel, values);
								int anzData = rows.Rows.Count;
								string delSqlStmnt = CreateSqlStmnt(rel, values, SqlStmntResultType.Delete);

								var info = new DependencyInfo(rel.FkTable.Name, rel.FkTable.Caption, rel.GetColumnInfo(false, true), anzData, rel.DependencyDataAction, delSqlStmnt, level);
								depInfos.Add(info);

								if (rows.Rows.Count > 0)
								{
									foreach (DataRow row in rows.Rows)
									{
										// Each loaded row becomes the key dictionary for the next
										// level, because the Select statement returns exactly the
										// referencing table's primary key columns; two loaded rows
										// with key column Id give two calls at level + 1, each
										// with one Id entry.
										var pkVal = new Dictionary<string, object>();
										for (int i7 = 0, loopTo = rows.Columns.Count - 1; i7 <= loopTo; i7++)
											pkVal.Add(rows.Columns[i7].ColumnName, row[i7]);

										// The loop does not stop at the first false, so every row
										// below is still recorded in depInfos.
										if (!CanDeleteDependencyData(dataSet, rel.FkTable.Name, pkVal, level + 1, depInfos))
                                            canDelete = false;
									}
								}

								break;
							}
					}
				}
			}

			return canDelete;
		}

		/// <summary>
		/// Runs the Count statement; a null or DBNull scalar counts as zero rows.
		/// </summary>
		private static int CheckHasData(BaseDataSet dataSet, Relation rel, object[] values)
		{
			if (dataSet == null)
                throw new ArgumentNullException(nameof(dataSet));
            if (rel == null)
                throw new ArgumentNullException(nameof(rel));

			int anz = 0;

			object sqlRes = dataSet.ExecuteScalar(CreateSqlStmnt(rel, values, SqlStmntResultType.Count), 120);

			if (sqlRes != null && !DBNull.Value.Equals(sqlRes))
                anz = Conversions.ToInteger(sqlRes);

			return anz;
		}

		/// <summary>
		/// Returns the key-side values for the relation, positioned to match rel.RelationColumns.
		/// When pkValues has exactly one entry per relation key column (names compared
		/// case-insensitively), its values are used as they stand, so their dictionary order must
		/// follow the relation column order. Otherwise the values are treated as the full primary
		/// key of the key table, and the relation's key columns are read from that row.
		/// </summary>
		private static object[] GetValues(BaseDataSet dataSet, Relation rel, Dictionary<string, object> pkValues)
		{
			if (dataSet == null)
                throw new ArgumentNullException(nameof(dataSet));
            if (rel == null)
                throw new ArgumentNullException(nameof(rel));
            if (pkValues == null)
                throw new ArgumentNullException(nameof(pkValues));

			bool hasAllValues = true;

			if (pkValues.Count == rel.RelationColumns.Count)
			{
				for (int i = 0, loopTo = rel.RelationColumns.Count - 1; i <= loopTo; i++)
				{
					if (pkValues.Keys.Where(itm => string.Equals(itm, rel.RelationColumns[i].PkColumn.Name, StringComparison.OrdinalIgnoreCase)).Count() == 0)
                        hasAllValues = false;
				}
			}
			else
				hasAllValues = false;

			object[] vals = pkValues.Select(itm => itm.Value).ToArray();

			if (hasAllValues)
				return vals;
			else
			{
				// The connection is opened here only if it was not already open, and the finally
				// block closes it only in that case, so a caller's open connection is left as
				// found.
				ConnectionState connState = dataSet.Connection.State;

				object[] results = new object[0];

				try
				{
					if (!connState.HasFlag(ConnectionState.Open))
						dataSet.Connection.Open();

					using (DbDataReader dr = dataSet.ExecuteReader(CreateSqlStmnt(rel, vals, SqlStmntResultType.SelPkVal), 120))
                    {
                        // Only the first row is read; with no row the result stays empty, and
                        // CreateSqlStmnt then throws because its length differs from the column
                        // count.
                        if (dr.HasRows)
                        {
                            dr.Read();

                            for (int i = 0, loopTo = dr.VisibleFieldCount - 1; i <= loopTo; i++)
                            {
                                // The array grows by one slot per field while keeping earlier
                                // entries, ending with VisibleFieldCount values.
                                results = (object[])Utils.CopyArray(results, new object[i + 1]);
                                results[i] = dr[i];
                            }
                        }
                    }
				}
				finally
				{
					if (!connState.HasFlag(ConnectionState.Open))
						dataSet.Connection.Close();
				}

				return results;
			}
		}

		/// <summary>
		/// Loads the matching rows of the referencing table through the Select statement, which
		/// returns only that table's primary key columns.
		/// </summary>
		private static DataTable GetRows(BaseDataSet dataset, Relation rel, object[] values)
		{
			if (dataset == null)
                throw new ArgumentNullException("dataSet");
            if (rel == null)
                throw new ArgumentNullException(nameof(rel));
			if (values == null)
                throw new ArgumentNullException(nameof(values));

			return dataset.LoadFromTable(null, CreateSqlStmnt(rel, values, SqlStmntResultType.Select), MissingSchemaAction.Add, true);
		}

		/// <summary>
		/// Shape of the generated statement: Select and SelPkVal read key columns, Count counts
		/// referencing rows, Delete removes them and Keep updates their foreign key columns.
		/// </summary>
		private enum SqlStmntResultType
		{
			Select,
			SelPkVal,
			Count,
			Delete,
			Keep
		}

		/// <summary>
		/// Builds the head chosen by resultType, then a WHERE clause that pairs cols[i] with
		/// values[i] by position, joined with AND. For a relation on table T with one foreign key
		/// column F, Count gives SELECT Count(*) AS Cnt FROM [T] WHERE ([F] = v), where v is the
		/// text SqlGetValueString makes of the value.
		/// </summary>
		private static string CreateSqlStmnt(Relation rel, object[] values, SqlStmntResultType resultType)
		{
			if (rel == null)
                throw new ArgumentNullException(nameof(rel));

			ReadOnlyCollection<Column> cols;
			string tblExpr;

            var sqlStmnt = new StringBuilder();
			switch (resultType)
			{
				case SqlStmntResultType.Delete:
					sqlStmnt.Append("DELETE");
					cols = new ReadOnlyCollection<Column>(rel.RelationColumns.Select(itm => itm.FkColumn).ToList());
					tblExpr = " FROM " + TypeExtensions.AddBrackets(rel.FkTable.Name, '[', ']');

					break;
				// Each foreign key column is set to its default value when it has one, otherwise
				// to NULL when it allows null; a column with neither is left out, and if none
				// qualifies the SET list stays empty.
				case SqlStmntResultType.Keep:
					sqlStmnt.Append("UPDATE ");

					cols = new ReadOnlyCollection<Column>(rel.RelationColumns.Select(itm => itm.FkColumn).ToList());
					// Empty because the table name is already part of the UPDATE head.
					tblExpr = "";
					sqlStmnt.Append(TypeExtensions.AddBrackets(rel.FkTable.Name, '[', ']'));

					sqlStmnt.Append(" SET ");

					var editSqlStmnt = new StringBuilder();
					for (int i = 0, loopTo = cols.Count - 1; i <= loopTo; i++)
					{
						Column col = cols[i];

						if (!string.IsNullOrWhiteSpace(col.DefaultValue))
						{
							if (editSqlStmnt.Length > 0) editSqlStmnt.Append(", ");

							editSqlStmnt.Append(TypeExtensions.AddBrackets(col.Name, '[', ']'));
							editSqlStmnt.Append(" = ");
							editSqlStmnt.Append(SqlSringHelper.SqlGetValueString(col.DefaultValue, col.DataType.GetNetType()));
						}
						else if (col.AllowNull)
						{
							if (editSqlStmnt.Length > 0) editSqlStmnt.Append(", ");

							editSqlStmnt.Append(TypeExtensions.AddBrackets(col.Name, '[', ']'));
							editSqlStmnt.Append(" = NULL");
						}
					}

					sqlStmnt.Append(editSqlStmnt.ToString());

					break;
				case SqlStmntResultType.Count:
					sqlStmnt.Append("SELECT Count(*) AS Cnt");
					cols = new ReadOnlyCollection<Column>(rel.RelationColumns.Select(itm => itm.FkColumn).ToList());
					tblExpr = " FROM " + TypeExtensions.AddBrackets(rel.FkTable.Name, '[', ']');

					break;
				default:
					{
						sqlStmnt.Append("SELECT ");

						List<Column> selCols;
						// SelPkVal filters the key table by its whole primary key and returns the
						// relation's key-side columns; Select filters the referencing table by its
						// foreign key columns and returns that table's primary key.
						if (resultType == SqlStmntResultType.SelPkVal)
						{
							cols = rel.PkTable.PkColumns;
							tblExpr = " FROM " + TypeExtensions.AddBrackets(rel.PkTable.Name, '[', ']');
							selCols = rel.RelationColumns.Select(itm => itm.PkColumn).ToList();
						}
						else
						{
							cols = new ReadOnlyCollection<Column>(rel.RelationColumns.Select(itm => itm.FkColumn).ToList());
							tblExpr = " FROM " + TypeExtensions.AddBrackets(rel.FkTable.Name, '[', ']');
							selCols = rel.FkTable.PkColumns.ToList();
						}

						var selStmtns = new StringBuilder();
						for (int i = 0, loopTo = selCols.Count - 1; i <= loopTo; i++)
						{
							if (selStmtns.Length > 0) selStmtns.Append(", ");
							selStmtns.Append(TypeExtensions.AddBrackets(selCols[i].Name, '[', ']'));
						}
						sqlStmnt.Append(selStmtns.ToString());

						break;
					}
			}

			if (!string.IsNullOrWhiteSpace(tblExpr))
                sqlStmnt.Append(tblExpr);

			// Both checks guard the positional pairing below; a mismatch, such as the empty result
			// from GetValues, throws instead of producing a partial WHERE clause.
			if (cols == null || cols.Count == 0)
                throw new InvalidOperationException("Es gibt keine Spalten für die \"WHERE\"-Bedingung.");
			if (cols.Count != values.Length)
                throw new InvalidOperationException("Die anzahl Werte für die \"WHERE\"-Bedingung stimmt nicht mit der anzahl Spalten überein.");

			var whereParts = new StringBuilder();
			for (int i = 0, loopTo1 = cols.Count - 1; i <= loopTo1; i++)
			{
				if (whereParts.Length > 0) whereParts.Append(" AND ");

				whereParts.Append("(");
				whereParts.Append(TypeExtensions.AddBrackets(cols[i].Name, '[', ']'));
				whereParts.Append(" = ");
				whereParts.Append(SqlSringHelper.SqlGetValueString(values[i], cols[i].DataType.GetNetType()));
				whereParts.Append(")");
			}

			if (whereParts.Length > 0)
			{
				sqlStmnt.Append(" WHERE ");
				sqlStmnt.Append(whereParts);
			}

			return sqlStmnt.ToString();
		}
	}

	/// <summary>
	/// Entries appear in the order the check found them, followed by deeper levels after their
	/// parent relation.
	/// </summary>
	public class DependencyInfos : ObservableCollection<DependencyInfo>
	{
		public DependencyInfos()
		{ }
		private bool _CanDelete;

		public bool CanDelete
		{
			get
			{ return _CanDelete; }
			set
			{
				// PropertyChanged is raised only when the value actually changes.
				if (_CanDelete != value)
				{
					_CanDelete = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs(nameof(CanDelete)));
				}
			}
		}

		/// <summary>
		/// Only entries with at least one row are returned; an empty collection gives an empty
		/// result.
		/// </summary>
		public ReadOnlyCollection<DependencyInfo> GetDependencyInfosPerAction(DependencyUpdateAction updAction)
        {
            if (Count == 0)
                return new ReadOnlyCollection<DependencyInfo>(new List<DependencyInfo>());

			List<DependencyInfo> res = this.Where(itm => itm.RowCount > 0 && itm.DependencyUpdateAction == updAction).ToList();

			return new ReadOnlyCollection<DependencyInfo>(res);
		}
	}

	/// <summary>
	/// Successfully and ErrorMsg are the only settable parts, filled in by DeleteDependencyData
	/// when the stored statement runs.
	/// </summary>
	public class DependencyInfo
    {
        internal DependencyInfo(string tblName, string tblCaption, string colInfo, int rowCount, DependencyUpdateAction updAction, string delSqlStmnt, int level)
		{
			_DBTableName = tblName;
			_Caption = tblCaption;
			_ColumnInfo = colInfo;
			_RowCount = rowCount;
			_DependencyUpdateAction = updAction;
			_DelSqlStatement = delSqlStmnt;
			_Level = level;
		}

		private string _DBTableName;
		private string _Caption;
		private string _ColumnInfo;
		private int _RowCount;
		/// <summary>
		/// 1 for relations of the checked row's own table, one more for each level of recursion.
		/// </summary>
		private int _Level;
		private DependencyUpdateAction _DependencyUpdateAction;
		private string _DelSqlStatement;
		private bool _Successfully;
		private string _ErrorMsg;

		public string DBTableName { get => _DBTableName; }

		public string Caption { get => _Caption; }

		public string ColumnInfo { get => _ColumnInfo; }

		public int RowCount { get => _RowCount; }

		public int Level { get => _Level; }

		public DependencyUpdateAction DependencyUpdateAction { get => _DependencyUpdateAction; }

		internal string DelSqlStatement { get => _DelSqlStatement; }

		internal bool Successfully { get => _Successfully; set => _Successfully = value; }

		internal string ErrorMsg { get => _ErrorMsg; set => _ErrorMsg = value; }
	}
}
