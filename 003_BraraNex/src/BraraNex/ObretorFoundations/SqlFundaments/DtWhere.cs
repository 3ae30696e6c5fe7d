/*
 * Turns one filter on a column into a parenthesized SQL fragment with up to two values joined by "
 * or ". The constructor quotes and escapes the values according to the condition, and get_synt
 * then builds BETWEEN, LIKE, case-insensitive LIKE or plain comparison syntax. The logical
 * connector and the tag are only stored here, for callers that join several fragments. After the
 * first get_synt call isvalid reports false, and LIKE values may have been rewritten in place.
 */
using System;
using System.Linq;

namespace BraraNex.ObretorFoundations.SqlFundaments
{
    public class DtWhere
    {
        private string m_field = "";
        private string m_value1 = "";
        private string m_value2 = "";
        private string m_condition = "";
        private string m_tag = "";
        private string m_logicalchain = "";
        private bool m_isvalid = true;

        /// <summary>
        /// A null value stays null so get_synt can render "is null". Strings are quoted with
        /// backslashes and single quotes escaped, so it's becomes 'it\'s'. For IN the string is
        /// wrapped in parentheses without escaping, so it must already be a comma-separated list.
        /// DateTime values use an invariant format, and everything else uses ToString.
        /// </summary>
        private string object2string(object v)
        {
            if (v == null)
            {
                return null;
            }
            if (v is string)
            {
                if (m_condition.Trim().ToUpper() != "IN")
                {
                    if ((string)v != "")
                        return "'" + v.ToString().Replace("\\", "\\\\").Replace("'", "\\'") + "'";
                    else
                        return "''";
                }
                else
                {
                    if ((string)v != "")
                        return "(" + v.ToString() + ")";
                    else
                        return "()";
                }
            }
            if (v is System.DateTime)
                return "'" + ((System.DateTime)v).ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "'";
            else
                return v.ToString();
        }

        public DtWhere(string campo, object v1, object v2, string condition, string tag, string logicalchain)
        {
            m_field = campo.ToUpper().Trim();
            // An empty condition becomes " = ". Any other condition is padded with spaces and
            // keeps its case, so "like" becomes " like ".
            m_condition = (condition.Trim() == "" ? " = " : " " + condition + " ");
            // The values are converted after m_condition is set because object2string chooses
            // between IN and quoted formatting from it.
            m_value1 = object2string(v1);
            m_value2 = object2string(v2);
            m_tag = tag;
            // When no connector is given, the default is " or ".
            m_logicalchain = (logicalchain == null || logicalchain == "" ? " or " : " " + logicalchain + " ");
            // For LIKE with one non-empty value, a % is inserted before the closing quote, so
            // 'abc' becomes 'abc%' and is later used as a prefix match on both sides of the or.
            if (m_condition.Trim().ToUpper() == "LIKE" && (m_value1 != null) && (m_value1.Trim() != "''") && (m_value2 == null))
            {
                m_value1 = m_value1.Insert(m_value1.Length - 1, "%");
            }
        }
        public string logicalchain { get { return m_logicalchain; } }
        public bool isvalid { get { return m_isvalid; } }
        public string get_synt()
        {
            string stringa = "";
            string stringa2 = "";
            string stringa1 = "";
            string cond = m_condition.Trim();
            switch (m_condition.Trim().ToUpper())
            {
                // Needs both values to be non-null; field "qta" with 5 and 9 gives "(QTA between 5
                // and 9)".
                case "BETWEEN": m_condition = " between ";
                    stringa = "(" + m_field + m_condition + m_value1.Trim() + " and " + m_value2.Trim() + ")";
                    break;
                case "LIKE_INSENSITIVE":
                case "LIKE":
                    cond = " like ";
                    // A missing or empty second value copies the first, and an empty first value
                    // copies the second, so a single value fills both terms.
                    if (m_value2 == null)
                    {
                        m_value2 = m_value1;
                    }
                    if (m_value1.CompareTo("''") == 0) {
                        m_value1 = m_value2;
                    }
                    if (m_value2.CompareTo("''") == 0)
                    {
                        m_value2 = m_value1;
                    }
                    // Non-empty quoted values that contain no % are wrapped for a contains match,
                    // so 'abc' becomes '%abc%'. The length check skips the empty literal ''.
                    if (m_value1.Contains("%") ==false && m_value1.Length > 2
                        && m_value1.StartsWith("'") && m_value1.EndsWith("'"))
                    {
                        m_value1 = m_value1.Insert(1, "%");
                        m_value1 = m_value1.Insert(m_value1.Length - 1, "%");
                    }
                    if (m_value2.Contains("%") == false && m_value2.Length > 2 
                        && m_value2.StartsWith("'") && m_value2.EndsWith("'"))
                    {
                        m_value2 = m_value2.Insert(1, "%");
                        m_value2 = m_value2.Insert(m_value2.Length - 1, "%");
                    }
                    switch (m_condition.Trim().ToUpper())
                    {
                        case "LIKE":
                            stringa = "(" + m_field + cond + m_value1.Trim() + " or " + m_field + cond + m_value2.Trim() + ")";
                            break;
                        case "LIKE_INSENSITIVE":
                            // Upper-cases both the column and the quoted patterns, so the match
                            // ignores case.
                            stringa = "(UPPER(" + m_field + ") " + cond + m_value1.Trim().ToUpper() + 
                                " or UPPER(" + m_field + ") " + cond + m_value2.Trim().ToUpper() + ")";
                            break;
                    }

                    break;
                default:
                    // Covers =, IN and any other operator; a null value renders as "is null".
                    if (m_value1 != null)
                    {
                        stringa2 = m_field + m_condition + m_value1;
                    }
                    else
                    {
                        stringa2 = m_field + " is null ";
                    }
                    // The second term is added only when the two strings differ. With value 1 and
                    // a null second value under " = ", the result is "(F = 1 or F is null )"; with
                    // both values 1 it is "(F = 1)".
                    if (m_value1 != m_value2)
                    {
                        if (m_value2 != null)
                        {
                            stringa1 = " or " + m_field + m_condition + m_value2;
                        }
                        else
                        {
                            stringa1 = " or " + m_field + " is null ";
                        }
                    }
                    stringa = "(" + stringa2 + stringa1 + ")";
                    break;
            }
            // Set on every call, whatever branch was taken.
            m_isvalid = false;
            return stringa;
        }
        public string tag
        {
            get { return m_tag; }
        }
    }
}
