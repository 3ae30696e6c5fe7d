/*
 * Collects every where condition recorded for one field name: the constructor stores the name and
 * seeds the list with a first DtWhere, and AddValue appends more in call order, which
 * SqlBuilder.creasqlwhere reads back through lista.
 */
using System.Collections.Generic;

namespace BraraNex.ObretorFoundations.SqlFundaments
{
	/// <summary>
	/// DtCampiWhere
	/// gestione di un gruppo di condizioni where su di un singolo campo
	/// </summary>
	public class DtCampiWhere
	{
		private string m_nome = "";
		private string m_table = "";
		/// <summary>
		/// Insertion order decides how creasqlwhere chains the conditions.
		/// </summary>
		private LinkedList<DtWhere> m_lista;

		public DtCampiWhere(string campo, string table, string tag, string logicalchain, object v1, object v2, string condition)
		{
			m_nome = campo;
			m_table = table;
			m_lista = new LinkedList<DtWhere>();
			m_lista.AddLast(new DtWhere(campo, v1, v2, condition, tag, logicalchain));
		}

		public string nomecampo
		{
			get
			{
				return m_nome;
			}
		}

		public LinkedList<DtWhere> lista
		{
			get
			{
				return m_lista;
			}
		}

		public void AddValue(string campo, object v1, object v2, string condition, string tag, string logicalchain)
		{
			m_lista.AddLast(new DtWhere(campo, v1, v2, condition, tag, logicalchain));
		}
	}
}
