/*
 * Renders one ORDER BY term as a column, qualified by its table when one is given, followed by the
 * sort direction and a trailing space.
 */
using System;

namespace BraraNex.ObretorFoundations.SqlFundaments
{
    public class DtOrder
    {
        private string m_field = "";
        private string m_table = "";
        private string m_typeord = "";

        /*
         typeord: ASC,DESC ...
         if empty ASC
        */        
        public DtOrder(string campo, string typeord, string tabella)
        {
            m_field = campo;
            // A blank or whitespace-only direction becomes "ASC". The typeord setter stores its
            // value without this default and without trimming.
            m_typeord = (typeord.Trim() != "" ? typeord.Trim() : "ASC");
            m_table = tabella;
        }

        public string get_synt()
        {
            string stringa = "";

            if (m_table != "")
                stringa = m_table.Trim() + "." + m_field.Trim() + " ";
            else
                stringa = m_field.Trim() + " ";
            // With campo "data", typeord "desc" and an empty tabella the result is "data desc ".
            stringa += m_typeord + " ";
            return stringa;
        }

        public string field
        {
            get
            {
                return m_field;
            }
        }

        public string typeord
        {
            get
            {
                return m_typeord;
            }
            set
            {
                m_typeord = value;
            }
        }
    }
}
