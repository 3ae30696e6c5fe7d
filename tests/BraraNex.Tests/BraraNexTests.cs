/*
 * Tests covering SQL text built by SqlMaker, commands run through DBMSBraranex, record locks,
 * string escaping, GlobalSetting's INI error codes, hashing, per-company table names and the
 * terminal-server probe. Database tests get their connection from Connessione, so they need
 * braranex.ini beside the test assembly and a reachable server; the SQL, escaping and INI-code
 * tests need neither.
 */
using System;
using System.Data;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using BraraNex.ObretorFoundations;
using TerminalServer_n;
using Xunit;

public class BraraNexTests
{
    /// <summary>
    /// INI files are looked up in the test assembly's folder, so they must be copied to the build
    /// output.
    /// </summary>
    static readonly string Cartella = Path.GetDirectoryName(typeof(BraraNexTests).Assembly.Location);

    /// <summary>The connection the settings give: braranex.ini points at this machine's MariaDB.</summary>
    internal static string Connessione()
    {
        // Credentials are set before reading the INI; the INI test below shows they end up in the
        // connection string.
        var impostazioni = new GlobalSetting { Utente = "braranex", Password = "braranex" };
        Assert.Equal(0, impostazioni.SetFromIni(Path.Combine(Cartella, "braranex.ini")));
        return impostazioni.ConnectionString;
    }

    [Fact]
    public void SqlMakerComponeSelectEConteggio()
    {
        var m = new SqlMaker();
        m.setmastertable("clienti", "c");
        m.addfields("nome", "n");
        m.addfields("citta");
        m.addjoin("ordini o", "LEFT JOIN", "c.id = o.cliente");
        m.addwhere("c.prov", "RM");
        m.addwhere("o.importo", 10, 20, "BETWEEN");
        m.addgroup("citta");
        m.addorder("nome", "DESC");
        // The copy is taken before resetorder, so clearing its order must leave m's ORDER BY
        // intact while the copy keeps its GROUP BY.
        var copia = new SqlMaker(m);
        copia.resetorder();
        // A single-value condition becomes an equality that also accepts null, WHERE fields come
        // out upper-cased, and the group field is qualified with the master alias c.
        Assert.Equal("SELECT nome n,citta  FROM clienti  LEFT JOIN ordini o ON c.id = o.cliente  WHERE  (C.PROV = 'RM' or C.PROV is null )  AND  (O.IMPORTO between 10 and 20)  GROUP BY c.citta  ORDER BY nome DESC ", m.QuerySelect);
        // With a GROUP BY the count is of distinct group values, and ORDER BY and GROUP BY are
        // left out.
        Assert.Equal("SELECT COUNT(DISTINCT(c.citta ))  FROM clienti  LEFT JOIN ordini o ON c.id = o.cliente  WHERE  (C.PROV = 'RM' or C.PROV is null )  AND  (O.IMPORTO between 10 and 20) ", m.QueryRowCount);
        Assert.EndsWith("GROUP BY c.citta ", copia.QuerySelect);
        var d = new SqlMaker();
        d.setmastertable("clienti");
        d.adddistinct("citta");
        Assert.Equal("SELECT  distinct( CITTA )  FROM clienti ", d.QuerySelect);
        // Distinct fields alone leave the count as COUNT(*).
        Assert.Equal(" SELECT COUNT(*) FROM clienti", d.QueryRowCount);
        var w = new SqlMaker();
        w.setmastertable("clienti");
        w.addwhere("nome", "ros", null, "LIKE");
        w.addwhere("nato", new DateTime(2026, 1, 2), new DateTime(2026, 1, 3), "BETWEEN");
        // LIKE gets a trailing %, and with a null second value the same test appears on both sides
        // of the OR; dates are written as 'yyyy-MM-dd HH:mm:ss'.
        Assert.Equal("SELECT COUNT(*)  FROM clienti  WHERE  (NOME like 'ros%' or NOME like 'ros%')  AND  (NATO between '2026-01-02 00:00:00' and '2026-01-03 00:00:00') ", w.QueryRowCount);
        var g = new SqlMaker();
        g.setmastertable("clienti");
        g.addgroup("citta");
        // With no alias set, the group field is qualified with the table name itself.
        Assert.Equal("SELECT COUNT(DISTINCT(clienti.citta ))  FROM clienti ", g.QueryRowCount);
    }

    [Fact]
    public void DBMSBraranexSuMariaDB()
    {
        var db = new DBMSBraranex { ConnectionString = Connessione() };
        // A temporary table exists only in this session, so nothing is left behind.
        db.ExecSqlNonQuery("CREATE TEMPORARY TABLE prova (id INT, nome VARCHAR(20))");
        Assert.Equal(2, db.ExecSqlNonQuery("INSERT INTO prova VALUES (1, 'uno'), (2, 'due')"));
        Assert.Equal(2u, db.ExecSqlScalar("SELECT COUNT(*) FROM prova"));
        db.ExecSql("SELECT nome FROM prova ORDER BY id");
        Assert.True(db.Reader.Read());
        Assert.Equal("uno", db.Reader.GetString(0));
        Assert.Equal(1, db.ExecSqlNonQuery("DELETE FROM prova WHERE id = 2"));
        // MAX over no rows is SQL NULL, yet 0 is expected, so a null scalar comes back as zero.
        Assert.Equal(0u, db.ExecSqlScalar("SELECT MAX(id) FROM prova WHERE id > 5"));
        db.SqlText = "SELECT * FROM prova";
        var tabella = new DataTable();
        // Sql2Table runs the SqlText set above; one row remains after the delete.
        Assert.Equal(1, db.Sql2Table(ref tabella));
        db.Connection.Close();
    }

    [Fact]
    public void LockRecordBloccaESblocca()
    {
        var utl = new SqlUtl_c { ApplicationUserName = "test" };
        utl.SetConnectionString(Connessione());
        // A fresh key per run keeps leftover locks from earlier runs from colliding.
        string chiave = Guid.NewGuid().ToString("N");
        Assert.Equal(0, utl.LockRecord(7, chiave, "CLIENTI"));
        // Locking the same record again while it is held returns 5114 rather than 0.
        Assert.Equal(5114, utl.LockRecord(7, chiave, "CLIENTI"));
        Assert.Equal(0, utl.UnLockRecord(7, "CLIENTI"));
        Assert.Equal(0, utl.LockRecord(7, chiave, "CLIENTI"));
        // Releasing by pid -1 frees the lock too, as the next successful lock shows.
        Assert.Equal(0, utl.UnLockRecordsByPid(-1));
        Assert.Equal(0, utl.LockRecord(7, chiave, "CLIENTI"));
        utl.UnLockRecordsByPid(-1);
        // The server clock must be within five minutes of the local one.
        Assert.True(Math.Abs((SqlUtl_c.GetServerDateTime(Connessione()) - DateTime.Now).TotalMinutes) < 5);
    }

    [Fact]
    public void FiltraCaratteriStringaEscapeETaglia()
    {
        Assert.Equal("O\\'Brien \\\\x", SqlUtl_c.filtraCaratteriStringa("O'Brien \\x", 20));
        Assert.Equal("abcd", SqlUtl_c.filtraCaratteriStringa("abcdef", 4));
        // The length is counted after escaping: "ab\'" is exactly 4 characters.
        Assert.Equal("ab\\'", SqlUtl_c.filtraCaratteriStringa("ab'cd", 4));
        // With a limit of 3, "ab\'" would be cut to "ab\", so the split escape pair is dropped
        // whole, leaving "ab".
        Assert.Equal("ab", SqlUtl_c.filtraCaratteriStringa("ab'c", 3));
    }

    [Fact]
    public void SetFromIniDaICodiciDErrore()
    {
        string[][] casi =
        {
            new[] { "ATSCHEMA=s", "ATSQL=1" }, new[] { "ATIPSRV=h", "ATSQL=1" }, new[] { "ATIPSRV=h", "ATSCHEMA=s" },
            new[] { "ATIPSRV=h", "ATSCHEMA=s", "ATSQL=0" }, new[] { "ATIPSRV=h", "ATSCHEMA=s", "ATSQL=x" },
            new[] { "ATIPSRV=h", "ATSCHEMA=s", "ATSQL=SI" },
        };
        // Each case leaves out or spoils one key: no ATIPSRV gives 2, no ATSCHEMA 3, no ATSQL 4,
        // ATSQL=0 5, a non-numeric ATSQL 6, and ATSQL=SI succeeds.
        int[] attesi = { 2, 3, 4, 5, 6, 0 };
        // A missing file gives 1.
        Assert.Equal(1, new GlobalSetting().SetFromIni(Path.Combine(Cartella, "assente.ini")));
        for (int i = 0; i < casi.Length; i++)
        {
            string ini = Path.GetTempFileName();
            File.WriteAllText(ini, "[Abal~environ]\n" + string.Join("\n", casi[i]) + "\n");
            var g = new GlobalSetting();
            Assert.Equal(attesi[i], g.SetFromIni(ini));
        }
        var s = new GlobalSetting { Utente = "u", Password = "p" };
        s.SetFromIni(Path.Combine(Cartella, "braranex.ini"));
        Assert.Equal("Database=braranex_test;Data Source=localhost;User Id=u;Password=p", s.ConnectionString);
        Assert.Equal(1, s.LivelloInfo);
    }

    [Fact]
    public void HashTabelleETerminalServer()
    {
        byte[] tutto = Encoding.GetEncoding(0).GetBytes("abcdef");
        // The three parts are hashed as one concatenated string, MD5 then Base64.
        Assert.Equal(Convert.ToBase64String(MD5.Create().ComputeHash(tutto)), FirmaDigitale_c.Hash("ab", "cd", "ef"));
        var t = new ObretorTable { azienda = "01" };
        t.AddTable("clienti");
        t.AddTableFixed("utenti");
        // AddTable stores the name upper-cased with the company code appended; AddTableFixed
        // stores it without the code.
        Assert.Equal("CLIENTI01", t["CLIENTI"]);
        Assert.Equal("UTENTI", t["UTENTI"]);
        // The test expects to run outside a terminal-services session.
        Assert.False(TerminalServer_c.AreWeRunningTerminalServices());
        Assert.True(TerminalServer_c.GetSessionId(out uint _));
    }
}
