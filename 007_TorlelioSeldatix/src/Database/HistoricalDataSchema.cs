/*
 * Builds a three-level typed DataSet: controller rows, channel rows under them and reading rows
 * under each channel. Each level is linked by a hidden text Id column that the caller must set on
 * both parent and child. The constructor adds the tables and then two nested relations made
 * without constraints, so duplicate Ids and children with no parent are accepted. Each table class
 * creates its columns through AddColumn and overrides the row-factory hooks, so every row it makes
 * is its typed row class. Each typed property writes the column directly and reads it through
 * GetText, which throws on an unset value.
 */
using System;
using System.Data;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Typed DataSet of one controller's history (HistoricalDataSchema.xsd): the controller
	/// (controller_history_cnd), its channels (ch) and their readings (hd). Both relations are
	/// nested, so WriteXml gives the .txd layout that Multiflex.Parser reads back. The key
	/// columns are text, since the Aegis converter keys rows by serial number and I/O letter.
	/// </summary>
	public class HistoricalDataSchema : DataSet
	{
		#region Members
		/// <summary>
		/// The same table instances added to Tables are kept here, so the typed properties and
		/// Tables[name] reach one object.
		/// </summary>
		private controller_history_cndDataTable tablecontroller_history_cnd;
		private chDataTable tablech;
		private hdDataTable tablehd;
		#endregion

		public HistoricalDataSchema()
		{
			this.DataSetName = "HistoricalDataSchema";
			// DataSetName and Namespace name the root element and its XML namespace in WriteXml
			// output.
			this.Namespace = "http://tempuri.org/HistoricalDataSchema.xsd";

			this.tablecontroller_history_cnd = new controller_history_cndDataTable();
			this.tablech = new chDataTable();
			this.tablehd = new hdDataTable();
			// The tables join the set before the relations are built, since a DataRelation's
			// columns must belong to tables in the same DataSet.
			this.Tables.Add(this.tablecontroller_history_cnd);
			this.Tables.Add(this.tablech);
			this.Tables.Add(this.tablehd);

			// Passing false creates no unique or foreign-key constraints, so no Id is checked on
			// add. Nested makes WriteXml write each ch row inside the controller row whose
			// controller_history_cnd_Id matches.
			DataRelation relation = new DataRelation("controller_history_cnd_ch", this.tablecontroller_history_cnd.controller_history_cnd_IdColumn, this.tablech.controller_history_cnd_IdColumn, false);
			relation.Nested = true;
			this.Relations.Add(relation);

			// Links each hd reading to the ch row with the same ch_Id, and nests it inside that
			// channel's element.
			relation = new DataRelation("ch_hd", this.tablech.ch_IdColumn, this.tablehd.ch_IdColumn, false);
			relation.Nested = true;
			this.Relations.Add(relation);
		}

		#region Properties
		public controller_history_cndDataTable controller_history_cnd
		{
			get{return this.tablecontroller_history_cnd;}
		}

		public chDataTable ch
		{
			get{return this.tablech;}
		}

		public hdDataTable hd
		{
			get{return this.tablehd;}
		}
		#endregion

		#region Helpers
		/// <summary>
		/// Adds a text column; the key columns are hidden so that only the nesting shows them.
		/// </summary>
		private static DataColumn AddColumn(DataTable table, string name, bool hidden)
		{
			// Every column is text with no expression. Hidden mapping keeps a column out of
			// WriteXml output, so a key shows only through where its child elements are placed.
			DataColumn column = new DataColumn(name, typeof(string), null, hidden ? MappingType.Hidden : MappingType.Element);
			table.Columns.Add(column);
			return column;
		}

		/// <summary>
		/// Reads a text column the way a generated typed row does: an unset value throws.
		/// </summary>
		private static string GetText(DataRow row, DataColumn column)
		{
			// No column has a default, so any column not set on a new row is DBNull. Reading it,
			// e.g. c_n before assignment, throws StrongTypingException naming the column and
			// table.
			if (row.IsNull(column))
				throw new StrongTypingException("The value for column '" + column.ColumnName + "' in table '" + column.Table.TableName + "' is DBNull.", null);
			// The cast holds because AddColumn makes every column a string column.
			return (string) row[column];
		}
		#endregion

		#region controller_history_cnd
		public class controller_history_cndDataTable : DataTable
		{
			private DataColumn columncontroller_history_cnd_Id;
			private DataColumn columnc_i;
			private DataColumn columnc_n;
			private DataColumn columnc_m_n;
			private DataColumn columnmetric_units;
			private DataColumn columndt;

			public controller_history_cndDataTable() : base("controller_history_cnd")
			{
				// Columns are added in this order, which sets their element order in WriteXml; the
				// hidden key comes last.
				this.columnc_i = AddColumn(this, "c_i", false);
				this.columnc_n = AddColumn(this, "c_n", false);
				this.columnc_m_n = AddColumn(this, "c_m_n", false);
				this.columnmetric_units = AddColumn(this, "metric_units", false);
				this.columndt = AddColumn(this, "dt", false);
				this.columncontroller_history_cnd_Id = AddColumn(this, "controller_history_cnd_Id", true);
			}

			public DataColumn controller_history_cnd_IdColumn { get{return this.columncontroller_history_cnd_Id;} }
			public DataColumn c_iColumn { get{return this.columnc_i;} }
			public DataColumn c_nColumn { get{return this.columnc_n;} }
			public DataColumn c_m_nColumn { get{return this.columnc_m_n;} }
			public DataColumn metric_unitsColumn { get{return this.columnmetric_units;} }
			public DataColumn dtColumn { get{return this.columndt;} }

			/// <summary>
			/// Rows are always made by NewRowFromBuilder, so the cast holds; an index outside Rows
			/// throws from the collection.
			/// </summary>
			public controller_history_cndRow this[int index]
			{
				get{return (controller_history_cndRow) this.Rows[index];}
			}

			/// <summary>
			/// NewRow returns a detached row with every column DBNull; it joins the table only
			/// through Addcontroller_history_cndRow.
			/// </summary>
			public controller_history_cndRow Newcontroller_history_cndRow()
			{
				return (controller_history_cndRow) this.NewRow();
			}

			public void Addcontroller_history_cndRow(controller_history_cndRow row)
			{
				// With no constraints on the set, the row is added without checking its Id.
				this.Rows.Add(row);
			}

			/// <summary>
			/// Clone and Copy call CreateInstance, so copies of the table keep this typed class and
			/// its columns.
			/// </summary>
			protected override DataTable CreateInstance()
			{
				return new controller_history_cndDataTable();
			}

			/// <summary>
			/// GetRowType tells DataTable which element type to use for row arrays, such as those
			/// from Select.
			/// </summary>
			protected override Type GetRowType()
			{
				return typeof(controller_history_cndRow);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				// Every row of this table is built here, which is why the typed casts in the
				// indexer and NewRow succeed.
				return new controller_history_cndRow(builder);
			}
		}

		public class controller_history_cndRow : DataRow
		{
			private controller_history_cndDataTable table;

			internal controller_history_cndRow(DataRowBuilder builder) : base(builder)
			{
				// The owning table is cached once so each property can reach its column objects
				// without recasting.
				this.table = (controller_history_cndDataTable) this.Table;
			}

			public string controller_history_cnd_Id
			{
				// The hidden key must match a ch row's controller_history_cnd_Id for that channel
				// to nest under this controller.
				get{return GetText(this, this.table.controller_history_cnd_IdColumn);}
				set{this[this.table.controller_history_cnd_IdColumn] = value;}
			}

			public string c_i
			{
				get{return GetText(this, this.table.c_iColumn);}
				set{this[this.table.c_iColumn] = value;}
			}

			public string c_n
			{
				get{return GetText(this, this.table.c_nColumn);}
				set{this[this.table.c_nColumn] = value;}
			}

			public string c_m_n
			{
				get{return GetText(this, this.table.c_m_nColumn);}
				set{this[this.table.c_m_nColumn] = value;}
			}

			public string metric_units
			{
				get{return GetText(this, this.table.metric_unitsColumn);}
				set{this[this.table.metric_unitsColumn] = value;}
			}

			public string dt
			{
				get{return GetText(this, this.table.dtColumn);}
				set{this[this.table.dtColumn] = value;}
			}
		}
		#endregion

		#region ch
		public class chDataTable : DataTable
		{
			private DataColumn columnch_Id;
			private DataColumn columnchi;
			private DataColumn columnchn;
			private DataColumn columncht;
			private DataColumn columnchu;
			private DataColumn columnchua;
			private DataColumn columnchla;
			private DataColumn columnt_p;
			private DataColumn columnchc;
			private DataColumn columnchus;
			private DataColumn columnchls;
			private DataColumn columncontroller_history_cnd_Id;

			/// <summary>
			/// A channel row carries two hidden keys: its own ch_Id, which its readings point to,
			/// and the controller key it nests under.
			/// </summary>
			public chDataTable() : base("ch")
			{
				this.columnchi = AddColumn(this, "chi", false);
				this.columnchn = AddColumn(this, "chn", false);
				this.columncht = AddColumn(this, "cht", false);
				this.columnchu = AddColumn(this, "chu", false);
				this.columnchua = AddColumn(this, "chua", false);
				this.columnchla = AddColumn(this, "chla", false);
				this.columnt_p = AddColumn(this, "t_p", false);
				this.columnchc = AddColumn(this, "chc", false);
				this.columnchus = AddColumn(this, "chus", false);
				this.columnchls = AddColumn(this, "chls", false);
				this.columnch_Id = AddColumn(this, "ch_Id", true);
				// This must equal a controller row's Id for the relation to place the channel
				// under it.
				this.columncontroller_history_cnd_Id = AddColumn(this, "controller_history_cnd_Id", true);
			}

			public DataColumn ch_IdColumn { get{return this.columnch_Id;} }
			public DataColumn chiColumn { get{return this.columnchi;} }
			public DataColumn chnColumn { get{return this.columnchn;} }
			public DataColumn chtColumn { get{return this.columncht;} }
			public DataColumn chuColumn { get{return this.columnchu;} }
			public DataColumn chuaColumn { get{return this.columnchua;} }
			public DataColumn chlaColumn { get{return this.columnchla;} }
			public DataColumn t_pColumn { get{return this.columnt_p;} }
			public DataColumn chcColumn { get{return this.columnchc;} }
			public DataColumn chusColumn { get{return this.columnchus;} }
			public DataColumn chlsColumn { get{return this.columnchls;} }
			public DataColumn controller_history_cnd_IdColumn { get{return this.columncontroller_history_cnd_Id;} }

			/// <summary>
			/// Rows come only from NewRowFromBuilder, so the cast to chRow always succeeds for an
			/// in-range index.
			/// </summary>
			public chRow this[int index]
			{
				get{return (chRow) this.Rows[index];}
			}

			public chRow NewchRow()
			{
				return (chRow) this.NewRow();
			}

			/// <summary>
			/// No Id is checked here; a channel whose parent key matches no controller is still
			/// added.
			/// </summary>
			public void AddchRow(chRow row)
			{
				this.Rows.Add(row);
			}

			/// <summary>
			/// Keeps Clone and Copy of the channel table typed.
			/// </summary>
			protected override DataTable CreateInstance()
			{
				return new chDataTable();
			}

			protected override Type GetRowType()
			{
				return typeof(chRow);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				return new chRow(builder);
			}
		}

		public class chRow : DataRow
		{
			private chDataTable table;

			internal chRow(DataRowBuilder builder) : base(builder)
			{
				// Caches the owning table for the column lookups in every property below.
				this.table = (chDataTable) this.Table;
			}

			public string ch_Id
			{
				// Reading an unset ch_Id throws, so a caller must assign it before any hd row
				// refers to it.
				get{return GetText(this, this.table.ch_IdColumn);}
				set{this[this.table.ch_IdColumn] = value;}
			}

			public string controller_history_cnd_Id
			{
				get{return GetText(this, this.table.controller_history_cnd_IdColumn);}
				set{this[this.table.controller_history_cnd_IdColumn] = value;}
			}

			public string chi
			{
				get{return GetText(this, this.table.chiColumn);}
				set{this[this.table.chiColumn] = value;}
			}

			public string chn
			{
				get{return GetText(this, this.table.chnColumn);}
				set{this[this.table.chnColumn] = value;}
			}

			public string cht
			{
				get{return GetText(this, this.table.chtColumn);}
				set{this[this.table.chtColumn] = value;}
			}

			public string chu
			{
				get{return GetText(this, this.table.chuColumn);}
				set{this[this.table.chuColumn] = value;}
			}

			public string chua
			{
				get{return GetText(this, this.table.chuaColumn);}
				set{this[this.table.chuaColumn] = value;}
			}

			public string chla
			{
				get{return GetText(this, this.table.chlaColumn);}
				set{this[this.table.chlaColumn] = value;}
			}

			public string t_p
			{
				get{return GetText(this, this.table.t_pColumn);}
				set{this[this.table.t_pColumn] = value;}
			}

			public string chc
			{
				get{return GetText(this, this.table.chcColumn);}
				set{this[this.table.chcColumn] = value;}
			}

			public string chus
			{
				get{return GetText(this, this.table.chusColumn);}
				set{this[this.table.chusColumn] = value;}
			}

			public string chls
			{
				get{return GetText(this, this.table.chlsColumn);}
				set{this[this.table.chlsColumn] = value;}
			}
		}
		#endregion

		#region hd
		public class hdDataTable : DataTable
		{
			private DataColumn columndt;
			private DataColumn columnav;
			private DataColumn columnlv;
			private DataColumn columnmv;
			private DataColumn columns;
			private DataColumn columnt;
			private DataColumn columnch_Id;

			/// <summary>
			/// Reading rows hold six text data columns and one hidden ch_Id that points to their
			/// channel.
			/// </summary>
			public hdDataTable() : base("hd")
			{
				this.columndt = AddColumn(this, "dt", false);
				this.columnav = AddColumn(this, "av", false);
				this.columnlv = AddColumn(this, "lv", false);
				this.columnmv = AddColumn(this, "mv", false);
				this.columns = AddColumn(this, "s", false);
				this.columnt = AddColumn(this, "t", false);
				// Several readings sharing one ch_Id are all written inside that channel's
				// element.
				this.columnch_Id = AddColumn(this, "ch_Id", true);
			}

			public DataColumn dtColumn { get{return this.columndt;} }
			public DataColumn avColumn { get{return this.columnav;} }
			public DataColumn lvColumn { get{return this.columnlv;} }
			public DataColumn mvColumn { get{return this.columnmv;} }
			public DataColumn sColumn { get{return this.columns;} }
			public DataColumn tColumn { get{return this.columnt;} }
			public DataColumn ch_IdColumn { get{return this.columnch_Id;} }

			/// <summary>
			/// The cast to hdRow holds because this table builds every row through
			/// NewRowFromBuilder.
			/// </summary>
			public hdRow this[int index]
			{
				get{return (hdRow) this.Rows[index];}
			}

			public hdRow NewhdRow()
			{
				return (hdRow) this.NewRow();
			}

			public void AddhdRow(hdRow row)
			{
				// A reading whose ch_Id matches no channel is still accepted, since the relation
				// has no constraint.
				this.Rows.Add(row);
			}

			/// <summary>
			/// Keeps Clone and Copy of the reading table typed.
			/// </summary>
			protected override DataTable CreateInstance()
			{
				return new hdDataTable();
			}

			protected override Type GetRowType()
			{
				return typeof(hdRow);
			}

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
			{
				return new hdRow(builder);
			}
		}

		public class hdRow : DataRow
		{
			private hdDataTable table;

			internal hdRow(DataRowBuilder builder) : base(builder)
			{
				// Caches the owning table for the property lookups below.
				this.table = (hdDataTable) this.Table;
			}

			public string ch_Id
			{
				get{return GetText(this, this.table.ch_IdColumn);}
				// Setting ch_Id to a channel's ch_Id is what places this reading under that
				// channel in the nested output.
				set{this[this.table.ch_IdColumn] = value;}
			}

			public string dt
			{
				get{return GetText(this, this.table.dtColumn);}
				set{this[this.table.dtColumn] = value;}
			}

			public string av
			{
				get{return GetText(this, this.table.avColumn);}
				set{this[this.table.avColumn] = value;}
			}

			public string lv
			{
				get{return GetText(this, this.table.lvColumn);}
				set{this[this.table.lvColumn] = value;}
			}

			public string mv
			{
				get{return GetText(this, this.table.mvColumn);}
				set{this[this.table.mvColumn] = value;}
			}

			public string s
			{
				get{return GetText(this, this.table.sColumn);}
				set{this[this.table.sColumn] = value;}
			}

			public string t
			{
				get{return GetText(this, this.table.tColumn);}
				set{this[this.table.tColumn] = value;}
			}
		}
		#endregion
	}
}
