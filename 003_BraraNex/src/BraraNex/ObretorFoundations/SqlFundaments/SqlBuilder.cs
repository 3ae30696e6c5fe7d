/*
 * Accumulates a SELECT as linked lists of fields, joins, per-field where groups and group, order
 * and distinct entries, plus a master table and paging values, and renders on demand: each sql*
 * property has its crea* method rebuild a cached m_sql* string from the list and then adds the
 * keyword. getqueryselect concatenates SELECT, DISTINCT, FROM, WHERE, GROUP BY, ORDER BY and LIMIT
 * in that order, and getquerycount picks one of four count forms. Joins not starting at the master
 * table are nested by linkjoin before each FROM render.
 */
using System;
using System.Collections.Generic;

namespace BraraNex.ObretorFoundations.SqlFundaments
{
	/// <summary>
	/// SqlBuilder
	/// Classe costruttrice delle stringhe di ricerca
	/// </summary>
	public class SqlBuilder : ISqlBuilder
	{
		/// <summary>
		/// Rows to skip and rows to return; sqllimit writes LIMIT only for a buffer above zero, and
		/// includes the offset only when it is above zero too.
		/// </summary>
		private long m_offset;
		private long m_buffer;
		private string m_mastertable="";
		private string m_masteralias="";
		private LinkedList<DtEntity> m_fieldlist;
		private LinkedList<DtJoin> m_joinlist;
		/// <summary>
		/// One group per trimmed, upper-cased field name, in first-added order; non-empty groups
		/// are ANDed.
		/// </summary>
		private LinkedList<DtCampiWhere> m_wherelist;
		private LinkedList<DtGroup> m_grouplist;
		private LinkedList<DtOrder> m_orderlist;
		private LinkedList<DtDistinct> m_distinctlist;
		private string m_sqlselect="";
		private string m_distinctcount = "";
		private string m_sqlfrom="";
		private string m_sqljoin="";
		private string m_sqlwhere="";
		private string m_sqlgroup="";
		private string m_sqlorder="";
		private string m_sqldistinct="";

		public SqlBuilder()
		{
			m_fieldlist = new LinkedList<DtEntity>();
			m_joinlist = new LinkedList<DtJoin>();
			m_wherelist = new LinkedList<DtCampiWhere>();
			m_grouplist = new LinkedList<DtGroup>();
			m_orderlist = new LinkedList<DtOrder>();
			m_distinctlist = new LinkedList<DtDistinct>();
		}

		/// <summary>
		/// New lists, so adding or removing entries leaves the original's lists alone, but the
		/// DtJoin and DtCampiWhere objects are shared, so links and conditions set on them show in
		/// both builders.
		/// </summary>
		public SqlBuilder(SqlBuilder originale)
		{
			m_mastertable = originale.m_mastertable;
			m_masteralias = originale.m_masteralias;
			m_sqlselect = originale.m_sqlselect;
			m_distinctcount = originale.m_distinctcount;
			m_sqlfrom = originale.m_sqlfrom;
			m_sqljoin = originale.m_sqljoin;
			m_sqlwhere = originale.m_sqlwhere;
			m_sqlgroup = originale.m_sqlgroup;
			m_sqlorder = originale.m_sqlorder;
			m_sqldistinct = originale.m_sqldistinct;
			m_offset = originale.m_offset;
			m_buffer = originale.m_buffer;

			m_fieldlist = new LinkedList<DtEntity>(originale.m_fieldlist);
			m_joinlist = new LinkedList<DtJoin>(originale.m_joinlist);
			m_wherelist = new LinkedList<DtCampiWhere>(originale.m_wherelist);
			m_grouplist = new LinkedList<DtGroup>(originale.m_grouplist);
			m_orderlist = new LinkedList<DtOrder>(originale.m_orderlist);
			m_distinctlist = new LinkedList<DtDistinct>(originale.m_distinctlist);
		}

		#region generazione campi SQL
		/// <summary>
		/// Joins field syntaxes with commas, for fields a and b "a,b", and leaves out fields
		/// isindistinct reports so they are left to sqldistinct.
		/// </summary>
		private int creasqlselect()
		{
			m_sqlselect = "";
			try
			{
				for (LinkedListNode<DtEntity> item = m_fieldlist != null ? m_fieldlist.First : null; item != null; item = item.Next)
				{
					DtEntity dte = item.Value;
					if (!this.isindistinct(dte.field))
					{
						m_sqlselect += dte.get_synt();
						m_sqlselect += item.Next != null ? "," : "";
					}
				}
				return 0;
			}
			catch
			{
				return 0;
			}
		}

		private int creasqljoin()
		{
			// Relinking first rebuilds the nesting from the current list; only tipo 0 joins are
			// written at top level, and a tipo 1 join appears only inside the join it is linked
			// to.
			this.linkjoin();
			m_sqljoin = "";
			try
			{
				for (LinkedListNode<DtJoin> item = m_joinlist != null ? m_joinlist.First : null; item != null; item = item.Next)
				{
					DtJoin dtj = item.Value;
					if (dtj.tipo == 0)
					{
						m_sqljoin += dtj.get_synt();
					}
				}
				if (m_joinlist == null || m_joinlist.Count == 0)
				{
					m_sqljoin = "";
				}

				return 0;
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// Has no catch, unlike the other crea* methods, so an exception here reaches the sqlwhere
		/// caller. Inside a group a later condition is joined by its own logicalchain, and an AND
		/// wraps all earlier text in parentheses.
		/// </summary>
		private int creasqlwhere()
		{
			LinkedListNode<DtCampiWhere> item;
			DtCampiWhere dtc;
			string singolacond = "";
			m_sqlselect = "";
			m_sqlwhere = "";
			//
			// clausole where
			if (m_wherelist != null && m_wherelist.Count > 0)
			{
				item = m_wherelist.First;
				while (item != null)
				{
					LinkedListNode<DtWhere> dfwd;
					DtWhere dfw;
					int len = 0;
					dtc = item.Value;

					if (dtc.lista != null && dtc.lista.Count > 0)
					{
						dfwd = dtc.lista.First;
						len = dtc.lista.Count;
						// One condition gets no parentheses; with more, this "(" is closed after
						// the loop.
						singolacond = len > 1 ? "(" : "";
						while (dfwd != null)
						{
							dfw = dfwd.Value;
							singolacond += " " + dfw.get_synt() + " ";
							if ((dfwd = dfwd.Next) != null)
							{
								dfw = dfwd.Value;
								// Example: c1, then c2 with OR, then c3 with AND give " (( c1 OR
								// c2 ) AND c3 )", so an AND takes everything before it as one
								// operand.
								if (dfw.logicalchain.Trim().ToUpper() == "AND")
								{
									singolacond = " (" + singolacond + ") ";
								}
								singolacond += dfw.logicalchain;
							}
						}
						if (len > 1)
						{
							singolacond += ")";
						}

						m_sqlwhere += singolacond;
					}
					// The AND separator is added only when the next group has conditions and where
					// text already exists.
					if ((item = item.Next) != null && item.List.Count > 0)
					{
						dtc = item.Value;
						if ((dtc != null) && (dtc.lista.Count > 0) && (m_sqlwhere != "")) { m_sqlwhere += " AND "; }
					}
				}
			}
			return 0;
		}

		/// <summary>
		/// Prefixes each entry with the master alias, or the master table when the alias is empty;
		/// alias m with entries s1 and s2 gives "m.s1, m.s2".
		/// </summary>
		private int creasqlgroup()
		{
			m_sqlgroup = "";
			try
			{
				for (LinkedListNode<DtGroup> item = m_grouplist != null ? m_grouplist.First : null; item != null;)
				{
					DtGroup dte = item.Value;

					if (m_masteralias != "")
					{
						m_sqlgroup = m_sqlgroup + m_masteralias + "." + dte.get_synt();
					}
					else
					{
						m_sqlgroup = m_sqlgroup + m_mastertable + "." + dte.get_synt();
					}


					// Advancing here rather than in the loop header adds ", " only when another
					// entry follows; Trim drops the previous entry's trailing spaces.
					if ((item = item.Next) != null)
					{
						m_sqlgroup = m_sqlgroup.Trim() + ", ";
					}
				}
				if (m_grouplist == null || m_grouplist.Count == 0)
				{
					m_sqlgroup = "";
				}

				return 0;
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// Same joining as creasqlgroup, with no table prefix.
		/// </summary>
		private int creasqlorder()
		{
			m_sqlorder = "";
			try
			{
				for (LinkedListNode<DtOrder> item = m_orderlist != null ? m_orderlist.First : null; item != null;)
				{
					DtOrder dte = item.Value;
					m_sqlorder += dte.get_synt();
					if ((item = item.Next) != null)
					{
						m_sqlorder = m_sqlorder.Trim() + ", ";
					}
				}
				if (m_orderlist == null || m_orderlist.Count == 0)
				{
					m_sqlorder = "";
				}

				return 0;
			}
			catch
			{
				return 0;
			}
		}

		private int creasqldistinct()
		{
			m_sqldistinct = "";
			try
			{
				for (LinkedListNode<DtDistinct> item = m_distinctlist != null ? m_distinctlist.First : null; item != null;)
				{
					DtDistinct dte = item.Value;
					m_sqldistinct += dte.get_synt();
					if ((item = item.Next) != null)
					{
						m_sqldistinct = m_sqldistinct.Trim() + ", ";
					}
				}
				if (m_distinctlist == null || m_distinctlist.Count == 0)
				{
					m_sqldistinct = "";
				}

				return 0;
			}
			catch
			{
				return 0;
			}
		}
		#endregion

		#region ricerca dt
		/// <summary>
		/// First node whose field equals the trimmed campo, case-sensitively, or null; delorder,
		/// reverseorder, getorder and isordered rely on it.
		/// </summary>
		private LinkedListNode<DtOrder> getordernode(string campo)
		{
			try
			{
				for (LinkedListNode<DtOrder> item = m_orderlist != null ? m_orderlist.First : null; item != null; item = item.Next)
				{
					if (item.Value.field == campo.Trim())
					{
						return item;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// addwhere stores names upper-cased, so a lower-case campo matches no group here.
		/// </summary>
		private LinkedListNode<DtCampiWhere> getwherenode(string campo)
		{
			try
			{
				for (LinkedListNode<DtCampiWhere> item = m_wherelist != null ? m_wherelist.First : null; item != null; item = item.Next)
				{
					if (item.Value.nomecampo == campo.Trim())
					{
						return item;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		private DtWhere getdtwherenode(string campo, string tag)
		{
			try
			{
				for (LinkedListNode<DtCampiWhere> item = m_wherelist != null ? m_wherelist.First : null; item != null; item = item.Next)
				{
					if (item.Value.nomecampo == campo.Trim())
					{
						for (LinkedListNode<DtWhere> item1 = item.Value.lista.First; item1 != null; item1 = item1.Next)
						{
							if (item1.Value.tag == tag)
							{
								return item1.Value;
							}
						}
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}
		#endregion

		/// <summary>
		/// Attaches pDtj to the first join whose right table equals its left table, ignoring case
		/// and outer spaces; without a match a tipo 1 join stays unlinked and is absent from the
		/// FROM text.
		/// </summary>
		private int linkto(DtJoin pDtj)
		{
			try
			{
				m_sqljoin = "";
				for (LinkedListNode<DtJoin> item = m_joinlist != null ? m_joinlist.First : null; item != null; item = item.Next)
				{
					DtJoin dtj = item.Value;
					if (dtj.righttable.Trim().ToUpper() == pDtj.lefttable.Trim().ToUpper())
					{
						dtj.link = pDtj;
						return 0;
					}
				}
				if (m_joinlist == null || m_joinlist.Count == 0)
				{
					m_sqljoin = "";
				}

				return 0;
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// Clearing links before relinking keeps a join removed by rmjoin from staying reachable
		/// through an old link.
		/// </summary>
		private int clearalllink()
		{
			try
			{
				m_sqljoin = "";
				for (LinkedListNode<DtJoin> item = m_joinlist != null ? m_joinlist.First : null; item != null; item = item.Next)
				{
					DtJoin dtj = item.Value;
					dtj.link = null;
				}
				if (m_joinlist == null || m_joinlist.Count == 0)
				{
					m_sqljoin = "";
				}

				return 0;
			}
			catch
			{
				return 0;
			}
		}

		#region ISqlBuilder Membri di
		public long buffer
		{
			get
			{
				return m_buffer;
			}
			set
			{
				m_buffer = value;
			}
		}

		public long offset
		{
			get
			{
				return m_offset;
			}
			set
			{
				m_offset = value;
			}
		}

		public string sqlselect
		{
			get
			{
				this.creasqlselect();
				// With no selectable fields only "SELECT " is returned, so the distinct part that
				// follows supplies the columns.
				return m_sqlselect.Trim() != "" ? "SELECT " + m_sqlselect + " " : "SELECT ";
			}
		}

		public string sqldistinct
		{
			get
			{
				this.creasqldistinct();
				if (m_sqldistinct.Trim() != "")
				{
					return " distinct( " + m_sqldistinct + ") ";
				}
				else
				{
					return "";
				}
			}
		}

		public string sqlfrom
		{
			get
			{
				this.creasqljoin();
				m_sqlfrom = " FROM " + m_mastertable + " " + m_sqljoin;
				return m_sqlfrom;
			}
		}

		public string sqlwhere
		{
			get
			{
				// creasqlwhere rebuilds m_sqlwhere from empty, so a second read does not stack
				// another WHERE.
				this.creasqlwhere();
				if (m_sqlwhere.Trim() != "")
				{
					m_sqlwhere = " WHERE " + m_sqlwhere;
				}
				return m_sqlwhere;
			}
		}

		public string sqlgroup
		{
			get
			{
				this.creasqlgroup();
				m_sqlgroup = m_sqlgroup.Trim() != "" ? " GROUP BY " + m_sqlgroup : "";
				return m_sqlgroup;
			}
		}

		public string sqlorder
		{
			get
			{
				this.creasqlorder();
				m_sqlorder = m_sqlorder.Trim() != "" ? " ORDER BY " + m_sqlorder : "";
				return m_sqlorder;
			}
		}

		public string sqllimit
		{
			get
			{
				// Offset 20 with buffer 10 gives " LIMIT 20,10", the offset,count form; offset 0
				// gives " LIMIT 10 "; buffer 0 gives no clause.
				if (m_buffer > 0)
				{
					if (m_offset > 0)
					{
						return " LIMIT " + m_offset.ToString() + "," + m_buffer.ToString() + "";
					}
					return " LIMIT " + m_buffer.ToString() + " ";
				}
				else
					return "";
			}
		}

		public string getqueryselect()
		{
			return this.sqlselect + this.sqldistinct + this.sqlfrom + this.sqlwhere + this.sqlgroup +
				this.sqlorder + this.sqllimit;
		}

		public string getquerycount()
		{
			const string testoconta = "SELECT COUNT(DISTINCT(";

			// With no where groups, no INNER join and no grouping, only the master table's rows
			// are counted; other joins and distinct are ignored.
			if (m_wherelist.Count == 0 && cisonoinnerjoin() == false && m_grouplist.Count == 0)
			{
				return " SELECT COUNT(*) FROM " + m_mastertable;
			}
			else if (sqldistinct.Trim().Length > 0 && sqlgroup.Trim().Length > 0)
			{
				// Distinct with grouping: the select without ORDER BY or LIMIT is wrapped in a
				// subquery aliased Tb_Alias and its rows counted.
				return "select count(*) nrec from (" + this.sqlselect + this.sqldistinct + this.sqlfrom + this.sqlwhere + this.sqlgroup + ") Tb_Alias ";
			}
			else if (m_distinctcount.Trim() != "")
			{
				// A setcountdistinct value such as m.id gives "SELECT COUNT(DISTINCT(m.id)) "
				// followed by FROM and WHERE.
				return testoconta + m_distinctcount + ")) " + this.sqlfrom + this.sqlwhere;
			}
			else
			{
				// creasqlgroup is called directly so m_sqlgroup holds the bare column list without
				// GROUP BY, usable as the COUNT(DISTINCT(...)) argument; with no grouping COUNT(*)
				// is used.
				this.creasqlgroup();
				if (m_sqlgroup.Trim() == "")
				{
					return "SELECT COUNT(*) " + this.sqlfrom + this.sqlwhere;
				}
				return testoconta + m_sqlgroup + ")) " + this.sqlfrom + this.sqlwhere;
			}
		}
		#endregion

		#region generzazioni Campi
		public void addfields(string campo, string aliascampo, string tabella, string aliastabella)
		{
			if (m_fieldlist != null)
			{
				m_fieldlist.AddLast(new DtEntity(campo, aliascampo, tabella, aliastabella));
			}
		}

		/// <summary>
		/// A field already listed, compared exactly, is not added again.
		/// </summary>
		public void adddistinct(string campo, string tabella)
		{
			try
			{
				for (LinkedListNode<DtDistinct> item = m_distinctlist != null ? m_distinctlist.First : null; item != null; item = item.Next)
				{
					if (item.Value.field == campo)
					{
						return;
					}
				}
				m_distinctlist.AddLast(new DtDistinct(campo, tabella));
			}
			catch
			{

			}
		}

		/// <summary>
		/// Compares each stored distinct field with campo upper-cased; creasqlselect uses the
		/// answer to leave fields out of the select list.
		/// </summary>
		public bool isindistinct(string campo)
		{
			try
			{
				for (LinkedListNode<DtDistinct> item = m_distinctlist != null ? m_distinctlist.First : null; item != null; item = item.Next)
				{
					if (item.Value.field == campo.ToUpper())
					{
						return true;
					}
				}
				return false;
			}
			catch
			{
				return false;
			}
		}
		#endregion

		#region generazioni Join
		/// <summary>
		/// A non-empty tag already present makes the call do nothing; untagged joins are never
		/// deduplicated.
		/// </summary>
		public void addjoin(string tbleft, string tbright, string join, string condizione, string tag)
		{
			try
			{
				for (LinkedListNode<DtJoin> item = m_joinlist != null ? m_joinlist.First : null; item != null; item = item.Next)
				{
					DtJoin dtj = item.Value;
					if (dtj.tag == tag && tag.Trim() != "")
					{
						return;
					}
				}
				// tipo 1 marks a join whose left table is not the master table, ignoring case, so
				// creasqljoin renders it only through linkjoin's nesting; setmastertable must come
				// before addjoin.
				int tipo = 0;
				if (tbleft.Trim().ToUpper() != m_mastertable.Trim().ToUpper())
				{
					tipo = 1;
				}
				// INNER joins go to the front, so they render before the others.
				if (join.ToUpper().IndexOf("INNER") != -1)
				{
					m_joinlist.AddFirst(new DtJoin(tbleft, tbright, join, condizione, tag, tipo));
				}
				else
				{
					m_joinlist.AddLast(new DtJoin(tbleft, tbright, join, condizione, tag, tipo));
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Links every join not starting at the master table under the join ending at its left
		/// table; creasqljoin calls it on each FROM render.
		/// </summary>
		public int linkjoin()
		{
			try
			{
				this.clearalllink();
				m_sqljoin = "";
				for (LinkedListNode<DtJoin> item = m_joinlist != null ? m_joinlist.First : null; item != null; item = item.Next)
				{
					DtJoin dtj = item.Value;
					if (dtj.lefttable.Trim().ToUpper() != m_mastertable.Trim().ToUpper())
					{
						this.linkto(dtj);
					}
				}
				if (m_joinlist == null || m_joinlist.Count == 0)
				{
					m_sqljoin = "";
				}

				return 0;
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// "inner join" is stored as "INNER " and matches after Trim; a bare "JOIN" does not.
		/// </summary>
		public bool cisonoinnerjoin()
		{
			try
			{
				m_sqljoin = "";
				for (LinkedListNode<DtJoin> item = m_joinlist != null ? m_joinlist.First : null; item != null; item = item.Next)
				{
					DtJoin dtj = item.Value;
					if (dtj.join.Trim().ToUpper() == "INNER")
					{
						return true;
					}
				}
				if (m_joinlist == null || m_joinlist.Count == 0)
				{
					m_sqljoin = "";
				}

				return false;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Removes only the first join whose tag matches exactly; an empty tag removes the first
		/// untagged join in list order.
		/// </summary>
		public void rmjoin(string tag)
		{
			try
			{
				for (LinkedListNode<DtJoin> item = m_joinlist != null ? m_joinlist.First : null; item != null; item = item.Next)
				{
					DtJoin dtj = item.Value;
					if (dtj.tag == tag)
					{
						m_joinlist.Remove(item);
						return;
					}
				}
			}
			catch
			{
			}
		}
		#endregion

		#region generazione MASTER TABELLA
		/// <summary>
		/// The master table feeds FROM, addjoin's tipo test and linkjoin; the alias is used only as
		/// the GROUP BY prefix.
		/// </summary>
		public void setmastertable(string table, string alias)
		{
			m_mastertable = table;
			m_masteralias = alias;
		}

		public void setmasteralias(string alias)
		{
			m_masteralias = alias;

		}

		public string getmastertable()
		{
			return m_mastertable;
		}
		#endregion

		#region generazione WHERE
		/// <summary>
		/// Names are trimmed and upper-cased, so "name" and " NAME " share one group; a new name
		/// starts a group, a known one gets the condition appended.
		/// </summary>
		public void addwhere(string campo, object v1, object v2, string condition, string tag, string logicalchain)
		{
			try
			{
				LinkedListNode<DtCampiWhere> item;
				DtCampiWhere dtr = null;
				for (item = m_wherelist.First; item != null; item = item.Next)
				{
					dtr = item.Value;
					if (dtr.nomecampo == campo.ToUpper().Trim())
					{
						break;
					}
					else
					{
						dtr = null;
					}
				}
				if (dtr == null)
				{
					dtr = m_wherelist.AddLast(new DtCampiWhere(campo.Trim().ToUpper(), "", tag, logicalchain, v1, v2, condition)).Value;
				}
				else
				{
					dtr.AddValue(campo.Trim().ToUpper(), v1, v2, condition, tag, logicalchain);
				}
			}
			catch
			{

			}
		}

		/// <summary>
		/// Matches field and tag ignoring case and outer spaces, removes the first matching
		/// condition and drops the group once empty, so getquerycount's empty-where check sees it
		/// gone.
		/// </summary>
		public void rmwhere(string campo, string tag)
		{
			try
			{
				for (LinkedListNode<DtCampiWhere> item = m_wherelist != null ? m_wherelist.First : null; item != null; item = item.Next)
				{
					if (item.Value.nomecampo.Trim().ToUpper() == campo.Trim().ToUpper())
					{
						for (LinkedListNode<DtWhere> db = item.Value.lista.First; db != null; db = db.Next)
						{
							if (db.Value.tag.Trim().ToUpper() == tag.Trim().ToUpper())
							{
								db.List.Remove(db.Value);
								if (db.List.Count == 0)
								{
									item.List.Remove(item.Value);
									m_wherelist.Remove(item);
								}
								return;
							}
						}
					}
				}
			}
			catch
			{

			}
		}

		public void resetwhere()
		{
			if (m_wherelist != null)
			{
				m_wherelist.Clear();
			}
		}

		public void resetorder()
		{
			if (m_orderlist != null)
			{
				m_orderlist.Clear();
			}
		}
		#endregion

		#region generazione GRUPPO
		public void addgroup(string campo, string tabella)
		{
			if (m_grouplist != null)
			{
				m_grouplist.AddLast(new DtGroup(campo, tabella));
			}
		}
		#endregion

		#region generazione ORDINE
		public void addorder(string campo, string typeord, string tabella)
		{
			if (m_orderlist != null)
			{
				m_orderlist.AddLast(new DtOrder(campo, typeord, tabella));
			}
		}

		public void delorder(string campo)
		{
			if (m_orderlist != null)
			{
				LinkedListNode<DtOrder> item = this.getordernode(campo);
				if (item != null)
				{
					m_orderlist.Remove(item);
				}
			}
		}

		/// <summary>
		/// Anything other than ASC becomes ASC, so the empty type from addorder(campo) turns ASC
		/// first, then DESC.
		/// </summary>
		public void reverseorder(string campo)
		{
			if (m_orderlist != null)
			{
				LinkedListNode<DtOrder> item = this.getordernode(campo);
				if (item != null)
				{
					if (item.Value.typeord.Trim().ToUpper() == "ASC")
					{
						item.Value.typeord = "DESC";
					}
					else
					{
						item.Value.typeord = "ASC";
					}
				}
			}
		}

		/// <summary>
		/// Returns the order type's first letter, "A" for ASC or "D" for DESC, or "" when the field
		/// is not ordered.
		/// </summary>
		public string getorder(string campo)
		{
			if (m_orderlist != null)
			{
				LinkedListNode<DtOrder> item = this.getordernode(campo);
				if (item != null)
				{
					return item.Value.typeord.Trim().ToUpper().Substring(0, 1);
				}
				else
				{
					return "";
				}
			}
			else
			{
				return "";
			}
		}

		public bool isordered(string campo)
		{
			if (m_orderlist != null)
			{
				if (this.getordernode(campo) != null)
				{
					return true;
				}
			}
			return false;
		}
		#endregion

		public void setcountdistinct(string countdistinct)
		{
			m_distinctcount = countdistinct;
		}
	}
}
