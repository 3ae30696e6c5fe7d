/*
 * Holds one select-list column and renders it through get_synt as table alias, dot, field and a
 * space-separated field alias, dropping either alias when empty; alias t, field ID and field alias
 * X give "t.ID X", and the table name is never written.
 */
namespace BraraNex.ObretorFoundations.SqlFundaments
{
	public class DtEntity
	{
		private string m_field;
		private string m_fieldalias;
		private string m_table;
		private string m_tablealias;

		public DtEntity(string field, string fieldalias, string table, string tablealias)
		{
			m_field = field;
			m_fieldalias = fieldalias;
			m_table = table;
			m_tablealias = tablealias;
		}

		public string get_synt()
		{
			string testo = "";
			testo += m_tablealias == "" ? "" : m_tablealias + ".";
			testo += m_field;
			testo += m_fieldalias == "" ? "" : " " + m_fieldalias;
			return testo;
		}

		public string field
		{
			get
			{
				return m_field;
			}
		}
		public string fieldalias
		{
			get
			{
				return m_fieldalias;
			}
		}
		public string table
		{
			get
			{
				return m_table;
			}
		}
		public string tablealias
		{
			get
			{
				return m_tablealias;
			}
		}
	}
}
