/*
 * Exposes the query builder through ISqlQuery, ISqlBuilder and ISqlBuilderOver by forwarding calls
 * to one private SqlBuilder, filling omitted arguments with empty aliases, tables and tags and a
 * null logicalchain. QuerySelect and QueryRowCount rebuild their SQL on every read, so later
 * changes to fields, joins or conditions show up in the next read.
 */
using BraraNex.ObretorFoundations.SqlFundaments;

namespace BraraNex.ObretorFoundations
{
	public class SqlMaker : ISqlQuery, ISqlBuilder , ISqlBuilderOver
	{
		private SqlBuilder m_sqlbuilder;
		public SqlMaker()
		{
			m_sqlbuilder = new SqlBuilder();
		}

		/// <summary>
		/// Builds over copies of the other builder's lists; the join and where-group objects inside
		/// are shared with the original.
		/// </summary>
		public SqlMaker(SqlMaker originale)
		{
			m_sqlbuilder = new SqlBuilder(originale.m_sqlbuilder);
		}

		#region ISqlQuery Membri di
		public string QueryRowCount
		{
			get { return m_sqlbuilder.getquerycount(); }
		}

		public string QuerySelect
		{
			get { return m_sqlbuilder.getqueryselect(); }
		}

		/// <summary>
		/// Returns fixed text that does not depend on the builder's state.
		/// </summary>
		public string QueryUpDate
		{
			get { return "UpDateQuery "; }
		}

		#endregion

		#region ISqlBuilder Membri di
		public long buffer
		{
			get
			{
				return m_sqlbuilder.buffer;
			}
			set
			{
				m_sqlbuilder.buffer = value;
			}
		}

		public long offset
		{
			get { return m_sqlbuilder.offset; }
			set { m_sqlbuilder.offset = value; }
		}

		public void addfields(string campo)
		{
			m_sqlbuilder.addfields(campo, "", "", "");
		}

		public void addfields(string campo, string aliascampo)
		{
			m_sqlbuilder.addfields(campo, aliascampo, "", "");
		}

		public void addfields(string campo, string aliascampo, string tabella, string aliastabella)
		{
			m_sqlbuilder.addfields(campo, aliascampo, tabella, aliastabella);
		}

		public void setmastertable(string table)
		{
			// Passing an empty alias replaces any alias set earlier.
			m_sqlbuilder.setmastertable(table, "");
		}

		public void setmasteralias(string alias)
		{
			m_sqlbuilder.setmasteralias(alias);
		}

		public void setmastertable(string table, string alias)
		{
			m_sqlbuilder.setmastertable(table, alias);
		}

		/// <summary>
		/// The left table is the master table at call time, which makes this a tipo 0 join rendered
		/// directly in FROM; call setmastertable first.
		/// </summary>
		public void addjoin(string tbright, string join, string condizione)
		{
			m_sqlbuilder.addjoin(m_sqlbuilder.getmastertable(), tbright, join, condizione, "");
		}

		public void addjoin(string tbright, string join, string condizione, string tag)
		{
			m_sqlbuilder.addjoin(m_sqlbuilder.getmastertable(), tbright, join, condizione, tag);
		}

		public void addjoin(string tbleft, string tbright, string join, string condizione, string tag)
		{
			m_sqlbuilder.addjoin(tbleft, tbright, join, condizione, tag);
		}

		public void rmjoin(string tag)
		{
			m_sqlbuilder.rmjoin(tag);
		}

		public void addwhereEx(string campo, object v1, string condition)
		{
			// The single value is passed as both v1 and v2.
			this.addwhereEx(campo, v1, v1, condition);
		}

		public void addwhereEx(string campo, object v1, object v2, string condition)
		{
			// Same call as the four-argument addwhere: no tag and a null logicalchain.
			m_sqlbuilder.addwhere(campo, v1, v2, condition, "", null);
		}

		public void addwhere(string campo, object v1, object v2, string condition)
		{
			m_sqlbuilder.addwhere(campo, v1, v2, condition, "", null);
		}

		public void addwhere(string campo, object v1)
		{
			// Empty condition and no second value; DtWhere decides how these render.
			m_sqlbuilder.addwhere(campo, v1, null, "", "", null);
		}

		public void addwhere(string campo, object v1, object v2)
		{
			m_sqlbuilder.addwhere(campo, v1, v2, "", "", null);
		}

		public void adddistinct(string campo)
		{
			m_sqlbuilder.adddistinct(campo, "");
		}

		public void adddistinct(string campo, string tabella)
		{
			m_sqlbuilder.adddistinct(campo, tabella);
		}

		public void addwhere(string campo, object v1, object v2, string condition,
			string tag, string logicalchain)
		{
			m_sqlbuilder.addwhere(campo, v1, v2, condition, tag, logicalchain);
		}

		public void removewhere(string campo, string tag)
		{
			m_sqlbuilder.rmwhere(campo, tag);
		}

		public void resetwhere()
		{
			m_sqlbuilder.resetwhere();
		}

		public void addgroup(string campo)
		{
			// Without a table, the entry is still prefixed with the master alias or table by
			// creasqlgroup.
			m_sqlbuilder.addgroup(campo, "");
		}

		public void addgroup(string campo, string tabella)
		{
			m_sqlbuilder.addgroup(campo, tabella);
		}

		public void addorder(string campo)
		{
			// An empty order type is stored, which reverseorder turns into ASC on its first call.
			m_sqlbuilder.addorder(campo, "", "");
		}

		public void addorder(string campo, string seq)
		{
			m_sqlbuilder.addorder(campo, seq, "");
		}

		public void addorder(string campo, string typeord, string tabella)
		{
			m_sqlbuilder.addorder(campo, typeord, tabella);
		}

		public void setcountdistinct(string value)
		{
			// Affects only QueryRowCount.
			m_sqlbuilder.setcountdistinct(value);
		}

		public void delorder(string campo)
		{
			m_sqlbuilder.delorder(campo);
		}

		public bool isordered(string campo)
		{
			return m_sqlbuilder.isordered(campo);
		}

		public void reverseorder(string campo)
		{
			m_sqlbuilder.reverseorder(campo);
		}

		public string getorder(string campo)
		{
			return m_sqlbuilder.getorder(campo);
		}

		public void resetorder()
		{
			m_sqlbuilder.resetorder();
		}

		#endregion
	}
}
