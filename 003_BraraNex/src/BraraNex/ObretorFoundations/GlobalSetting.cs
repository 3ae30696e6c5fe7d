/*
 * Holds the application's login and server settings and fills the server address, schema and
 * information level from an INI file. SetFromIni checks the keys of the [Abal~environ] section one
 * at a time and stops at the first failure, returning its number and a message. ConnectionString
 * then combines the values read with Utente and Password, which callers set directly, into a MySQL
 * connection string. The IniFile_c reader is kept in m_Ini and reused by calls that pass no file
 * name.
 */
using Ini_n;
using System.IO;
namespace BraraNex.ObretorFoundations
{
    public class GlobalSetting
    {
        private string mUtente = "";
        private string mPassword = "";
        private string mIpDBMS = "";
        private string mSchema = "";
        private string mAzienda = "";
        private string mPercorsoNews = "";
        private string mNews = "";
        private string mFileIni = "";
        private string mTestDG = "";
        /// <summary>
        /// Created by SetFromIni and kept, so later calls without a file name read through the same
        /// object.
        /// </summary>
        public IniFile_c m_Ini;
        /// <summary>
        /// Stays 0 unless ATSQL parses as a number above 0; the value "SI" passes validation but
        /// leaves it unchanged.
        /// </summary>
        private int mLivelloInfo;
        public maspos_s loginInfo;

        public int LivelloInfo
        {
            get { return mLivelloInfo; }
            set { mLivelloInfo = value; }
        }
      
      /// <summary>
      /// Only this field decides the ConnectionString format, and nothing in this class changes it,
      /// so it stays GE_FD_MYSQL.
      /// </summary>
      private enum_FornitoriDatiReadOnly mTipoDBMS = enum_FornitoriDatiReadOnly.GE_FD_MYSQL;

      public GlobalSetting()
        {

        }

        public string FileIni
        {
            get { return mFileIni; }
            set { mFileIni = value; }
        }

        public string TestDG
        {
            get { return mTestDG; }
            set { mTestDG = value; }
        }

        public string Utente
        {
            get { return mUtente; }
            set { mUtente = value; }
        }
        public string Password
        {
            get { return mPassword; }
            set { mPassword = value; }
        }
        public string IpDBMS
        {
            get { return mIpDBMS; }
            set { mIpDBMS = value; }
        }
        public string Schema
        {
            get { return mSchema; }
            set { mSchema = value; }
        }
        public string Azienda
        {
            get { return mAzienda; }
            set { mAzienda = value; }
        }
            public string PercorsoNews
        {
            get { return mPercorsoNews; }
            set { mPercorsoNews = value; }
        }
        public string News
        {
            get { return mNews; }
            set { mNews = value; }
        }

        /// <summary>
        /// Legge le variabli fondamentali dal file.
        /// </summary>
        /// <returns>
        ///   0   tutto ok
        ///   1   file inesistente
        ///   2   errore ATIPSRV non trovata o invalida
        ///   3   errore ATSCHEMA non trovato o invalido
        ///   4   errore ATSQL non trovata o invalida
        ///   5   errore ATSQL non maggiore di 0
        ///   6   errore ATSQL non numerica
        /// </returns>
        public int SetFromIni()
        {
            string errMsg;
            // Uses mFileIni, which holds the last path passed in or set through FileIni.
            return SetFromIni(mFileIni, out errMsg);
        }

        public int SetFromIni(string iniFile)
        {
            string errMsg;
            return SetFromIni(iniFile, out errMsg);
        }

        public int SetFromIni(string iniFile, out string errMsg)
        {
            errMsg = "";
            // A null argument keeps the path already stored.
            if (iniFile != null)
            {
                mFileIni = iniFile;
            }
            if (!System.IO.File.Exists(mFileIni))
            {
                errMsg = mFileIni + " file not found";
                return 1;
            }
            // A new reader is created when none exists or when a file name is passed, even the
            // same one; a null argument reuses the existing reader.
            if (m_Ini == null || iniFile != null)
                m_Ini = new IniFile_c(mFileIni);
            mIpDBMS = m_Ini.IniReadValue("Abal~environ", "ATIPSRV");
            // An empty value counts the same as a missing key.
            if (mIpDBMS == null || mIpDBMS.Length <= 0)
            {
                errMsg = "file " + mFileIni + " [Abal~environ] ATIPSRV (not found or invalid)";
                return 2;
            }
            mSchema = m_Ini.IniReadValue("Abal~environ", "ATSCHEMA");
            if (mSchema == null || mSchema.Length <= 0)
            {
                errMsg = "file " + mFileIni + " [Abal~environ] ATSCHEMA (not found or invalid)";
                return 3;
            }
            string strLivInfo = m_Ini.IniReadValue("Abal~environ", "ATSQL");
            if (strLivInfo == null || strLivInfo.Length <= 0)
            {
                errMsg = "file " + mFileIni + " [Abal~environ] ATSQL (not found or invalid)";
                return 4;
            }
            try
            {
                // int.Parse throws on non-numeric text, and the catch below handles that case.
                int liv = int.Parse(strLivInfo);
                // Zero and negative numbers parse but are rejected with 5.
                if (liv <= 0)
                {
                    errMsg = "file " + mFileIni + " [Abal~environ] ATSQL invalid (must be > 0)";
                    return 5;
                }
                mLivelloInfo = liv;
            }
            catch
            {
                // The literal "SI" is accepted: the method returns 0 and LivelloInfo keeps its
                // previous value. Any other non-numeric text, for example "abc" or a number too
                // large for int, returns 6.
                if (strLivInfo != "SI")
                {
                    errMsg = "file " + mFileIni + " [Abal~environ] ATSQL=" + strLivInfo + " (must be a number > 0)";
                    return 6;
                }

            }
            return 0;
        }

        public string ConnectionString
        {
            get
            {
                switch (mTipoDBMS)
                {
                    case enum_FornitoriDatiReadOnly.GE_FD_MYSQL:
                        // For example, schema "db1", server "host1", user "u" and password "p"
                        // give "Database=db1;Data Source=host1;User Id=u;Password=p".
                        return "Database=" + mSchema + ";Data Source=" + mIpDBMS + ";User Id=" + mUtente + ";Password=" + mPassword;

                    // MSSQL and any other value produce an empty string.
                    case enum_FornitoriDatiReadOnly.GE_FD_MSSQL:
                        return "";

                    default:
                        return "";
                }
            }
        }

    }
}
