/*
 * Starts the real main board and checks what happens at startup and from its menu: licence binding
 * to the machine's board serial, login and logout, the menus each authorization leaves visible,
 * the Arabic switch, exit, and the timed copy of the database. Each test starts from licence '0',
 * English and no logged-in user, builds its own board with Start or through Ui.ProgramEnds, and
 * disposes it afterwards. The timer test moves the process's local clock through a one-offset zone
 * file named by TZ, so the board's time check sees the chosen minute, and then restores TZ.
 */
using System;
using System.IO;
using System.Linq;
using System.Management;
using System.Windows.Forms;
using Project3;
using Project3.Forms;
using Xunit;

namespace Cashier.Tests
{
    /// <summary>The board's start: licence, login, roles, language, exit and the daily copy.</summary>
    public class StartTests : IClassFixture<FreshDatabase>, IDisposable
    {
        /// <summary>
        /// Set by Start and disposed in Dispose, so each test's board is released.
        /// </summary>
        FrmMainBoard board;

        public StartTests()
        {
            // A licence of '0' lets startup treat this as a first start and bind itself to this
            // machine.
            FreshDatabase.Exec("Update licenseTable Set license='0'");
            General.Language = "en-US";
            // Empty, so no user counts as logged in when the board starts.
            General.UsernName = "";
        }

        public void Dispose()
        {
            if (board != null) board.Dispose();
        }

        FrmMainBoard Start()
        {
            board = new FrmMainBoard();
            board.Show();
            return board;
        }

        /// <summary>
        /// Returns the SerialNumber of the last baseboard that WMI reports, or "" if it reports
        /// none.
        /// </summary>
        static string Serial()
        {
            string serial = "";
            foreach (ManagementObject o in new ManagementObjectSearcher("Select * From Win32_BaseBoard").Get())
                serial = o["SerialNumber"].ToString();
            return serial;
        }

        [Fact]
        public void FirstStartBindsTheInstallToThisBoardAndAsksForLogin()
        {
            Start();
            // A non-empty serial keeps the next check from passing on two empty strings.
            Assert.NotEqual("", Serial());
            Assert.Equal(Serial(), FreshDatabase.Scalar("Select license From licenseTable"));
            Assert.IsType<FrmLogin>(board.MdiChildren.Single());
            Assert.False(board.EnableMenuStrip);
        }

        [Fact]
        public void AnotherMachinesSerialOpensOnlyTheLicenceFormWhichClosesTheProgram()
        {
            // A serial that does not match this machine.
            FreshDatabase.Exec("Update licenseTable Set license='another-board'");
            // ProgramEnds reports whether the program ended while the callback worked the board.
            Assert.True(Ui.ProgramEnds(board =>
            {
                Form licence = board.MdiChildren.Single();
                Assert.IsType<FrmLicense>(licence);
                Assert.False(board.EnableMenuStrip);
                Assert.Equal("another-board", FreshDatabase.Scalar("Select license From licenseTable"));
                Ui.Find<Button>(licence, "btnClose").PerformClick();
                // Closing the licence form disposes the board itself.
                Assert.True(board.IsDisposed);
            }));
        }

        [Fact]
        public void LoginSetsUserRoleAndLogoutTextAndLogoutAsksAgain()
        {
            Start();
            // An empty result means a successful login showed no message.
            Assert.Empty(Ui.Login(board, "Admin", "admin"));
            Assert.Equal("Admin", General.UsernName);
            Assert.Equal("Logout (Admin)", board.Username);
            Assert.True(board.EnableMenuStrip);
            Assert.Empty(board.MdiChildren);
            // Admin can reach Add User.
            Assert.True(Ui.Field<ToolStripMenuItem>(board, "AddUsertoolStripMenuItem9").Available);

            // Logging out brings the login form back and disables the menu strip again.
            Ui.Field<ToolStripMenuItem>(board, "LogouttoolStripMenuItem7").PerformClick();
            Assert.IsType<FrmLogin>(board.MdiChildren.Single());
            Assert.False(board.EnableMenuStrip);
        }

        [Fact]
        public void LoginInArabicWritesTheArabicLogoutText()
        {
            General.Language = "ar-JO";
            Start();
            Ui.Login(board, "Admin", "admin");
            // The Arabic text puts the name in parentheses first.
            Assert.Equal("(Admin)تسجيل خروج", board.Username);
        }

        [Fact]
        public void WrongPasswordShowsAMessageAndStays()
        {
            Start();
            // A wrong password leaves the login form open and no user set.
            Assert.Equal(new[] { "Wrong user name or password" }, Ui.Login(board, "Admin", "wrong"));
            Assert.IsType<FrmLogin>(board.MdiChildren.Single());
            Assert.False(board.EnableMenuStrip);
            Assert.Equal("", General.UsernName);
        }

        [Theory]
        [InlineData("User", "ChangePasswordtoolStripMenuItem10 toolStripMenuItem13",
            "AttachmenttoolStripMenuItem5 AddPrintertoolStripMenuItem6 backupAndRestoreToolStripMenuItem AddUsertoolStripMenuItem9 DeletedBillHistorytoolStripMenuItem16 StatementMenutoolStripMenuItem18 categoryToolStripMenuItem")]
        [InlineData("Admin", "AttachmenttoolStripMenuItem5 AddPrintertoolStripMenuItem6 backupAndRestoreToolStripMenuItem AddUsertoolStripMenuItem9 DeletedBillHistorytoolStripMenuItem16 StatementMenutoolStripMenuItem18 categoryToolStripMenuItem ChangePasswordtoolStripMenuItem10", "")]
        [InlineData("Owner", "AddUsertoolStripMenuItem9",
            "toolStripMenuItem1 toolStripMenuItem11 toolStripMenuItem13 StatementMenutoolStripMenuItem18 categoryToolStripMenuItem ChangePasswordtoolStripMenuItem10")]
        public void EachRoleSeesTheMenusItsAuthorizationLeaves(string role, string shown, string hidden)
        {
            // Password and Authorization are in brackets in the SQL; the user is named "u" plus
            // the role.
            FreshDatabase.Exec("Insert Into UsersTable (UserName, [Password], [Authorization]) Values (?, ?, ?)", "u" + role, "pw", role);
            Start();
            Ui.Login(board, "u" + role, "pw");
            // The item name is passed as the assertion message, so a failure shows which menu item
            // is wrong.
            foreach (string item in shown.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                Assert.True(Ui.Field<ToolStripMenuItem>(board, item).Available, item);
            foreach (string item in hidden.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                Assert.False(Ui.Field<ToolStripMenuItem>(board, item).Available, item);
        }

        [Fact]
        public void ArabicIsSavedAndTheProgramRestartsInIt()
        {
            Start();
            Ui.Login(board, "Admin", "admin");
            try
            {
                // Application.Restart starts the entry program anew; the test host has none, so it
                // refuses after the choice is saved.
                Assert.Throws<NotSupportedException>(() => Ui.Field<ToolStripMenuItem>(board, "ArabictoolStripMenuItem4").PerformClick());
                Assert.Equal("ar-JO", General.Language);
                // Reload reads the stored settings again, which shows the language was saved and
                // not only held in memory.
                Project3.Properties.Settings.Default.Reload();
                Assert.Equal("ar-JO", Project3.Properties.Settings.Default.Language);
                Assert.Equal("(Admin)تسجيل خروج", board.Username);
            }
            finally
            {
                // Puts English back in the saved settings, so later starts are not in Arabic.
                Project3.Properties.Settings.Default.Language = "en-US";
                Project3.Properties.Settings.Default.Save();
            }
        }

        [Theory]
        [InlineData(DialogResult.No, false)]
        [InlineData(DialogResult.Yes, true)]
        public void ExitClosesTheProgramOnlyAfterYes(DialogResult answer, bool closed)
        {
            // The program ends only when the answer is Yes.
            Assert.Equal(closed, Ui.ProgramEnds(board =>
            {
                Ui.Login(board, "Admin", "admin");
                // The exit button asks first, and only Yes closes the board.
                Assert.Equal(new[] { "Exit the System ???" }, Ui.Answer(answer, () => Ui.Find<Button>(board, "btnExit").PerformClick()));
                Assert.Equal(closed, board.IsDisposed);
            }));
        }
    
        [Theory]
        [InlineData(45, true)]
        [InlineData(46, false)]
        public void At1845TheTimerCopiesTheDatabaseToDriveD(int minute, bool copied)
        {
            Start();
            // Under Mono (MONO_IOMAP=all) D:\Project2.accdb is the file Project2.accdb in a folder
            // named D: in the folder the program runs in.
            string copy = Path.Combine("D:", "Project2.accdb");
            Directory.CreateDirectory("D:");
            // Old content that differs from the database, so a copy is visible and its absence is
            // too.
            File.WriteAllText(copy, "yesterday's copy");
            try
            {
                // The clock reads 18:minute only inside this block, for the tick.
                using (LocalClockAt(18, minute))
                    Ui.Call(board, "timer_Tick", null, EventArgs.Empty);
                // With 45 the file matches the database byte for byte; with 46 the old text is
                // still there.
                Assert.Equal(copied, File.ReadAllBytes(FreshDatabase.DbPath).SequenceEqual(File.ReadAllBytes(copy)));
            }
            finally
            {
                // Removes the D: folder and the copy inside it.
                Directory.Delete("D:", true);
            }
        }

        /// <summary>
        /// Moves this process's local time zone so that the local clock reads hour:minute now: TZ
        /// names a one-offset zone file written here (the real clock keeps running).
        /// </summary>
        static IDisposable LocalClockAt(int hour, int minute)
        {
            // After second 55 it waits for the next minute, so the minute read below is still
            // current when the tick runs.
            if (DateTime.UtcNow.Second > 55) System.Threading.Thread.Sleep(6000);
            // The current UTC time in minutes since midnight.
            int now = DateTime.UtcNow.Hour * 60 + DateTime.UtcNow.Minute;
            // The minutes to add to UTC to reach the target, kept in 0–1439 because C# % can be
            // negative; for 18:45 at UTC 20:00 this gives (1125 − 1200) % 1440 = −75, and −75 +
            // 1440 = 1365.
            int offset = ((hour * 60 + minute - now) % 1440 + 1440) % 1440;
            // Moves the offset into −720..720, so 1365 becomes −75, one hour fifteen minutes
            // behind UTC.
            if (offset > 720) offset -= 1440;
            string zone = Path.GetTempFileName();
            using (BinaryWriter w = new BinaryWriter(File.Create(zone)))
            {
                // The file starts with the TZif magic, then 16 zero bytes for the version and the
                // reserved area.
                w.Write(System.Text.Encoding.ASCII.GetBytes("TZif"));
                w.Write(new byte[16]);
                // Six big-endian counts; the only non-zero ones declare one time type and four
                // bytes of abbreviation.
                foreach (int count in new[] { 0, 0, 0, 0, 1, 4 }) w.Write(BigEndian(count));
                // The single type's offset from UTC, in seconds.
                w.Write(BigEndian(offset * 60));
                // A zero daylight flag and abbreviation index 0 for the single type.
                w.Write(new byte[] { 0, 0 });
                w.Write(System.Text.Encoding.ASCII.GetBytes("TST\0"));
            }
            Environment.SetEnvironmentVariable("TZ", zone);
            // Clears the cached zone, so DateTime.Now uses the new TZ at once.
            TimeZoneInfo.ClearCachedData();
            return new Restore(zone);
        }

        /// <summary>
        /// Reverses BitConverter's bytes, which gives big-endian order on a little-endian machine,
        /// as the zone file needs.
        /// </summary>
        static byte[] BigEndian(int value)
        {
            byte[] b = BitConverter.GetBytes(value);
            Array.Reverse(b);
            return b;
        }

        /// <summary>
        /// Undoes LocalClockAt when disposed: it unsets TZ, clears the cached zone and deletes the
        /// file.
        /// </summary>
        sealed class Restore : IDisposable
        {
            readonly string zone;
            public Restore(string zone) { this.zone = zone; }
            public void Dispose()
            {
                // With TZ unset, local time falls back to the system zone.
                Environment.SetEnvironmentVariable("TZ", null);
                TimeZoneInfo.ClearCachedData();
                File.Delete(zone);
            }
        }
    }
}
