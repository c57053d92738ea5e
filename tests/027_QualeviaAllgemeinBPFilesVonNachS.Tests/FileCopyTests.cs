/*
 * Copies files between disk and a BPFiles table through clsBPFilesVonNachSQLDLL, against an empty
 * database file reached with the OleDbStandIn connection classes. Each test instance gets its own
 * temporary folder and a freshly created BPFiles table. Answer replies to the message boxes a copy
 * shows by setting DialogResult on the newest open form from a timer, while the copy runs on the
 * test thread.
 */
using System;
using System.IO;
using System.Windows.Forms;
using OleDbStandIn;
using Qualevia.Allgemein.BPFilesVonNachSQLDLL;
using Xunit;

public class FileCopyTests
{
    private readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
    private readonly string connectionString;

    public FileCopyTests()
    {
        string database = Path.Combine(dir, "server.db");
        File.WriteAllBytes(database, new byte[0]);
        connectionString = "Provider=SQLOLEDB;Data Source=" + database;
        Execute("CREATE TABLE BPFiles (ID INTEGER PRIMARY KEY, Dateiname TEXT(255), Dateityp TEXT(50), DateiBLOB OLEOBJECT)");
    }

    private object Execute(string sql)
    {
        using (OleDbConnection connection = new OleDbConnection(connectionString))
        {
            connection.Open();
            return new OleDbCommand(sql, connection).ExecuteScalar();
        }
    }

    private void Copy(string direction, string file, bool overwrite = false)
    {
        clsBPFilesVonNachSQLDLL copy = new clsBPFilesVonNachSQLDLL();
        copy.Direction = direction;
        copy.ConnectionString = connectionString;
        copy.DateiName = file;
        copy.DateiTyp = "TEXTE";
        copy.Overwrite = overwrite;
        // DoIt is expected to return 0 in every case here, including a refused overwrite and a
        // name that BPFiles does not hold.
        Assert.Equal(0, copy.DoIt());
    }

    private string Write(string folder, string text)
    {
        // Every written file is named LV.txt, in different subfolders, so copies from different
        // folders share one stored name.
        string file = Path.Combine(Directory.CreateDirectory(Path.Combine(dir, folder)).FullName, "LV.txt");
        File.WriteAllText(file, text);
        return file;
    }

    /// <summary>Answers the next message boxes in turn; true if each answer met a box.</summary>
    private static bool Answer(Action action, params DialogResult[] answers)
    {
        int shown = 0;
        Form answered = null;
        Timer timer = new Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            if (Application.OpenForms.Count == 0) return;
            // The last open form is taken as the newest box. Remembering it keeps a box that is
            // still closing from taking a second answer.
            Form box = Application.OpenForms[Application.OpenForms.Count - 1];
            if (box == answered) return;
            answered = box;
            // Setting DialogResult on the modal box closes it with that answer.
            box.DialogResult = answers[shown++];
            if (shown == answers.Length) timer.Stop();
        };
        timer.Start();
        action();
        timer.Dispose();
        // Fewer boxes than answers leaves shown short, so the caller's Assert.True fails.
        return shown == answers.Length;
    }

    [Fact]
    public void CopiesAFileIntoBPFilesAndBackOut()
    {
        Copy("TOSQL", Write("a", "first"));
        Copy("TOSQL", Write("b", "second"));
        // Name and type key the row: the second copy replaces the first one's content.
        Assert.Equal(1L, Convert.ToInt64(Execute("SELECT COUNT(*) FROM BPFiles WHERE Dateiname = 'LV.txt' AND Dateityp = 'TEXTE'")));

        string target = Path.Combine(Directory.CreateDirectory(Path.Combine(dir, "c")).FullName, "LV.txt");
        // With Overwrite set, no question is asked, so no Answer wrapper is needed.
        Copy("FROMSQL", target, true);
        Assert.Equal("second", File.ReadAllText(target));
    }

    [Fact]
    public void CopyingOutOverAnExistingFileAsksFirst()
    {
        Copy("TOSQL", Write("a", "stored"));
        string target = Write("b", "local");
        // No to the overwrite question leaves the local file as it was.
        Assert.True(Answer(() => Copy("FROMSQL", target), DialogResult.No));
        Assert.Equal("local", File.ReadAllText(target));
        Assert.True(Answer(() => Copy("FROMSQL", target), DialogResult.Yes));
        Assert.Equal("stored", File.ReadAllText(target));
        // A name that BPFiles does not hold is reported, and no file is written.
        string other = Path.Combine(dir, "b", "other.txt");
        Assert.True(Answer(() => Copy("FROMSQL", other), DialogResult.OK));
        Assert.False(File.Exists(other));
        // Nor is a local file of that name given up when the user agrees to overwrite it.
        File.WriteAllText(other, "local");
        // Yes answers the overwrite question and OK closes the report that the name is missing.
        // The local file must survive both.
        Assert.True(Answer(() => Copy("FROMSQL", other), DialogResult.Yes, DialogResult.OK));
        Assert.Equal("local", File.ReadAllText(other));
    }

    [Fact]
    public void OnlyTheExactDirectionsCopy()
    {
        // The direction is matched case-sensitively, so tosql copies nothing while DoIt still
        // returns 0.
        Copy("tosql", Write("a", "text"));
        Assert.Equal(0L, Convert.ToInt64(Execute("SELECT COUNT(*) FROM BPFiles")));
    }
}
