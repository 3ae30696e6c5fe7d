/*
 * Declares how SQL text is assembled piece by piece and then read back. ISqlBuilder takes fields,
 * joins, conditions, groups and order with every parameter spelled out. ISqlBuilderOver gives
 * overloads that leave out the table, alias, tag or second value. ISqlQuery returns the finished
 * row-count, select and update strings.
 */
namespace BraraNex.ObretorFoundations.SqlFundaments
{
	/// <summary>The queries a query object gives.</summary>
	public interface ISqlQuery
	{
		string QueryRowCount { get; }
		string QuerySelect { get; }
		string QueryUpDate { get; }
	}

	/// <summary>Building a query: fields, tables, joins, conditions, groups and order.</summary>
	public interface ISqlBuilder
	{
		long buffer { get; set; }
		long offset { get; set; }
		void addfields(string campo, string aliascampo, string tabella, string aliastabella);
		void adddistinct(string campo, string tabella);
		/// <summary>
		/// The tag names the join, and rmjoin takes only a tag, so a join added without one cannot
		/// be picked out for removal.
		/// </summary>
		void addjoin(string tbleft, string tbright, string join, string condizione, string tag);
		void rmjoin(string tag);
		void setmastertable(string table, string alias);
		void setmasteralias(string alias);
		/// <summary>
		/// The second value goes with two-value conditions; the tag lets a condition be dropped
		/// later by field and tag.
		/// </summary>
		void addwhere(string campo, object v1, object v2, string condition, string tag, string logicalchain);
		void resetwhere();
		void addgroup(string campo, string tabella);
		/// <summary>
		/// Order entries are looked up by field name, so delorder, isordered, reverseorder and
		/// getorder all take only campo.
		/// </summary>
		void addorder(string campo, string typeord, string tabella);
		void delorder(string campo);
		bool isordered(string campo);
		void reverseorder(string campo);
		string getorder(string campo);
		void resetorder();
		void setcountdistinct(string value);
	}

	/// <summary>The shorter forms of the building methods.</summary>
	public interface ISqlBuilderOver
	{
		void addfields(string campo);
		void addfields(string campo, string aliascampo);
		void setmastertable(string table);
		void addjoin(string tbright, string join, string condizione);
		void addjoin(string tbright, string join, string condizione, string tag);
		void addwhereEx(string campo, object v1, string condition);
		void addwhereEx(string campo, object v1, object v2, string condition);
		void addwhere(string campo, object v1);
		void addwhere(string campo, object v1, object v2);
		void addwhere(string campo, object v1, object v2, string condition);
		void adddistinct(string campo);
		void removewhere(string campo, string tag);
		void addgroup(string campo);
		void addorder(string campo);
		void addorder(string campo, string seq);
	}
}
