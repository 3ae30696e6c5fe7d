/*
 * Holds one column name, optionally qualified by a table name, and renders it as a SQL fragment
 * for a DISTINCT list. The constructor upper-cases both names, but a table assigned later through
 * the table property is stored exactly as given.
 */
using System;

namespace BraraNex.ObretorFoundations.SqlFundaments
{
    public class DtDistinct
    {
        private string m_field = "";
        private string m_table = "";

        public DtDistinct(string campo, string tabella)
        {
            m_field = campo.ToUpper();
            m_table = tabella.ToUpper();
        }

        /// <summary>
        /// With campo "cod" and tabella "art" the result is "ART.COD ", including the trailing
        /// space; an empty table gives "COD ".
        /// </summary>
        public string get_synt()
        {
            string stringa = "";

            if (m_table != "")
                stringa = m_table.Trim() + "." + m_field.Trim() + " ";
            else
                stringa = m_field.Trim() + " ";

            return stringa;
        }


        public string field
        {
            get
            {
                return m_field;
            }
        }

        public string table
        {
            get
            {
                return m_table;
            }
            set
            {
                m_table = value;
            }
        }
    }
}
