/*
 * Describes one join from a left to a right table with its ON condition, tag and tipo flag; the
 * constructor reduces the join text to its kind, and get_synt renders the clause, nesting the
 * DtJoin that SqlBuilder.linkjoin stores in link.
 */
using System;
using System.Collections.Generic;

namespace BraraNex.ObretorFoundations.SqlFundaments
{
	/// <summary>
	/// DtJoin
	/// </summary>
	public class DtJoin
	{
		private string m_tableleft = "";
		private string m_tableright = "";
		private string m_join = "";
		private string m_condition = "";

		private string m_jointag = "";

		private int m_tipo;
		private DtJoin m_link;

		public DtJoin(string tableleft, string tableright, string join, string condition, string jointag, int tipo)
		{
			m_tableleft = tableleft;
			m_tableright = tableright;
			m_join = join.ToUpper().Trim();
			m_condition = condition;
			m_jointag = jointag;
			m_tipo = tipo;
			m_link = null;
			// "left join" becomes "LEFT JOIN", s is 5 and Remove keeps "LEFT "; a bare "JOIN"
			// gives s 0 and stays whole.
			int s = m_join.ToUpper().IndexOf("JOIN");
			if (s > 0)
			{
				m_join = m_join.Remove(s);
			}
		}

		public string get_synt()
		{
			// Only the bare "JOIN" case still contains JOIN, so no second keyword is added.
			string sp = m_join.ToUpper().IndexOf("JOIN") != -1 ? "" : " JOIN ";

			if (m_link != null)
			{
				//tabella stessa doppio join
				return m_join.ToUpper().Trim() + " " + sp + " ( " + m_tableright + m_link.get_synt() + " ) ON " + m_condition;
			}
			else
			{
				return " " + m_join.ToUpper().Trim() + sp + m_tableright + " ON " + m_condition + " ";
			}
		}

		public string lefttable
		{
			get
			{
				return m_tableleft;
			}
		}

		public string righttable
		{
			get
			{
				return m_tableright;
			}
		}

		public string join
		{
			get
			{
				return m_join;
			}

		}

		public string tag
		{
			get
			{
				return m_jointag;
			}
		}

		public int tipo
		{
			get
			{
				return m_tipo;
			}
			set
			{
				m_tipo = value;
			}
		}

		/// <summary>
		/// DtJoin concatenata
		/// </summary>
		public DtJoin link
		{
			get
			{
				return m_link;
			}
			set
			{
				m_link = value;
			}
		}
	}
}
