/*
 * Renders one GROUP BY column as "table.field " or, when the table is empty, as "field ". Both
 * names are trimmed but keep the case they were given, unlike DtDistinct.
 */
using System;

namespace BraraNex.ObretorFoundations.SqlFundaments
{
    public class DtGroup
    {
        private string m_field = "";
        private string m_table = "";

        public DtGroup(string campo, string tabella)
        {
            m_field = campo;
            m_table = tabella;
        }

        public string get_synt()
        {
            string stringa;
            if (m_table != "")
                stringa = m_table.Trim() + "." + m_field.Trim() + " ";
            else
                stringa = m_field.Trim() + " ";
            return stringa;
        }

    }
}
