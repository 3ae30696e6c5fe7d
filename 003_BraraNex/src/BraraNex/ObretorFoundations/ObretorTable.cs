/*
 * Maps upper-cased logical table names to physical names in a Hashtable; Hashtable.Add throws if
 * the same name is added twice.
 */
using System;
using System.Collections;

namespace BraraNex.ObretorFoundations
{
    public class ObretorTable : Hashtable
    {
        string mAzienda;

        public ObretorTable()
        {
            mAzienda = "";
        }

        public string azienda 
        {
            get { return mAzienda; }
            set { mAzienda = value; }
        }

        public void AddTable(string nomeneutro)
        {
            // With azienda "x1", AddTable("art") maps "ART" to "ARTX1"; the suffix is the company
            // value at the moment of the call.
            Add(nomeneutro.ToUpper(),nomeneutro.ToUpper() + mAzienda.ToUpper());
        }

        public void AddTableFixed(string nomeneutro)
        {
            Add(nomeneutro.ToUpper(), nomeneutro.ToUpper());
        }

        public void RenAz(string aziendanew)
        {
 
        }
    }
}
