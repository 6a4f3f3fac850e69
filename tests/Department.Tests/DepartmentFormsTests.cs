/*
 * UI tests for two department windows that load their content over HTTP through a local server.
 * One DepartmentService is shared by the whole test class: it holds the temp directory, the served
 * JSON file and the server process. Each test first rewrites that file with Serve and then builds
 * a form. Clicks are checked by placing an executable recorder on PATH with ExpectOpen, clicking
 * through Click, and reading the log with Opened.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Newtonsoft.Json;
using Project3;
using Xunit;

// Starts the department service stand-in (stubs/department-api) on a free 127.0.0.1 port and
// points http_proxy at it, as a run does; each test writes the JSON it serves.
public sealed class DepartmentService : IDisposable
{
    /// <summary>
    /// The GUID in "N" format adds 32 hex digits with no hyphens, so separate runs never share a
    /// directory.
    /// </summary>
    public readonly string Dir = Path.Combine(Path.GetTempPath(), "department-tests-" + Guid.NewGuid().ToString("N"));
    public string Json { get { return Path.Combine(Dir, "resources.json"); } }
    readonly Process server;

    public DepartmentService()
    {
        Directory.CreateDirectory(Dir);
        string root = AppDomain.CurrentDomain.BaseDirectory;
        // Walks up from the test binaries' folder until a parent holds stubs/department-api. The
        // trailing slash is trimmed first, because GetDirectoryName of "a/b/" would return "a/b"
        // and the loop would never move up.
        while (!Directory.Exists(Path.Combine(root, "stubs", "department-api")))
            root = Path.GetDirectoryName(root.TrimEnd('/'));
        server = Process.Start(new ProcessStartInfo("python3",
            "\"" + Path.Combine(root, "stubs", "department-api", "department_api.py") + "\" \"" + Json + "\" 0")
            { UseShellExecute = false, RedirectStandardOutput = true });
        // Only the first stdout line is read, and its text after the last colon is taken as the
        // port: a line ending in ":41234" gives "41234".
        string port = server.StandardOutput.ReadLine().Split(':').Last();
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" + port);
    }

    public void Dispose()
    {
        // Deleting Dir also removes the bin recorders and opened.log that ExpectOpen created
        // there.
        server.Kill();
        Directory.Delete(Dir, true);
    }
}

/// <summary>
/// xUnit builds one DepartmentService for this class and disposes it after the last test, so every
/// test shares the same server and resources.json.
/// </summary>
public class DepartmentFormsTests : IClassFixture<DepartmentService>
{
    readonly DepartmentService service;

    public DepartmentFormsTests(DepartmentService service)
    {
        this.service = service;
    }

    void Serve(string forms, string lab)
    {
        // The fragments are joined without escaping, so callers must pass raw JSON text.
        File.WriteAllText(service.Json, "{\"forms\":" + forms + ",\"tutorsAndLabInformation\":" + lab + "}");
    }

    /// <summary>
    /// Minimal payloads for the half of the document a test does not inspect.
    /// </summary>
    const string SomeForms = "{\"graduateForms\":[],\"undergraduateForms\":[]}";
    const string SomeLab = "{\"title\":\"Lab\",\"description\":\"Help\",\"tutoringLabHoursLink\":\"http://department.example/hours\"}";

    // Mono first runs the address as a program when one of that name is on PATH (and only then
    // hands it to a browser): a recorder placed there for the expected address shows what a
    // click opened.
    string ExpectOpen(string address)
    {
        string bin = Path.Combine(service.Dir, "bin"), log = Path.Combine(service.Dir, "opened.log");
        string recorder = Path.Combine(bin, address.Replace("://", ":/"));
        Directory.CreateDirectory(Path.GetDirectoryName(recorder));
        // The script strips the bin prefix from $0 and appends the rest, which is the address as
        // it was looked up.
        File.WriteAllText(recorder, "#!/bin/sh\necho \"${0#" + bin + "/}\" >> \"" + log + "\"\n");
        Process.Start("chmod", "+x \"" + recorder + "\"").WaitForExit();
        // Prepends bin only once, so repeated calls do not keep lengthening PATH.
        if (!Environment.GetEnvironmentVariable("PATH").StartsWith(bin))
            Environment.SetEnvironmentVariable("PATH", bin + ":" + Environment.GetEnvironmentVariable("PATH"));
        // Removing the old log means any log found later was written after this call.
        File.Delete(log);
        return log;
    }

    static string Opened(string log, bool wait)
    {
        // With wait set, polls up to 50 times at 100 ms, about 5 s. Without it, the file is
        // checked once.
        for (int i = 0; wait && i < 50 && !File.Exists(log); i++) Thread.Sleep(100);
        return File.Exists(log) ? File.ReadAllText(log).Trim() : null;
    }

    static void Click(LinkLabel link)
    {
        try
        {
            // Calls the protected OnLinkClicked with the first link, so LinkClicked handlers run
            // as they would on a real click. Unwrapping the invocation exception lets the
            // handler's own exception reach the test.
            typeof(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(link, new object[] { new LinkLabelLinkClickedEventArgs(link.Links[0]) });
        }
        catch (TargetInvocationException e) { throw e.InnerException; }
    }

    static T[] All<T>(Control parent) where T : Control
    {
        // Depth-first, with each parent listed before its children: form → panel → label yields
        // panel, then label.
        return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All<Control>(c))).OfType<T>().ToArray();
    }

    [Fact]
    public void FormsFormListsGraduateThenUndergraduateLinksAndOpensThem()
    {
        Serve("{\"graduateForms\":[{\"formName\":\"Program of Study\",\"href\":\"g/study.pdf\"}," +
              "{\"formName\":\"Title Page\",\"href\":\"g/title.pdf/\"}]," +
              "\"undergraduateForms\":[{\"formName\":\"Title Page\",\"href\":\"u/title/\"}]}", SomeLab);
        using (Forms_Form form = new Forms_Form())
        {
            Control panel = form.Controls["formLink_layout"];
            Assert.Equal(new[] { "Graduate Forms", "Program of Study", "Title Page", "\n\nUndergraduate Forms", "Title Page" },
                panel.Controls.Cast<Control>().Select(c => c.Text));
            LinkLabel[] links = panel.Controls.OfType<LinkLabel>().ToArray();
            // The test expects the trailing slash to be dropped from "g/title.pdf/" but kept on
            // "u/title/".
            Assert.Equal(new object[] { "g/study.pdf", "g/title.pdf", "u/title/" }, links.Select(l => l.Links[0].LinkData));

            string log = ExpectOpen("http://department.example/g/title.pdf");
            Click(links[1]);
            Assert.Equal("http://department.example/g/title.pdf", Opened(log, true));
        }
    }

    [Fact]
    public void LabTutorsFormShowsTheLabAndOpensOnlyWebAddresses()
    {
        Serve(SomeForms, "{\"title\":\"Tutoring Lab\",\"description\":\"Drop in for help.\",\"tutoringLabHoursLink\":\"https://department.example/lab/hours\"}");
        using (LabTutors_Form form = new LabTutors_Form())
        {
            Assert.Equal("Tutoring Lab", form.Controls["lbl_title"].Text);
            Assert.Equal("Drop in for help.", All<Label>(form).Single(l => l.Name == "lbl_descript").Text);
            string log = ExpectOpen("https://department.example/lab/hours");
            Click(All<LinkLabel>(form).Single());
            Assert.Equal("https://department.example/lab/hours", Opened(log, true));
        }
        foreach (string href in new[] { "\"lab/hours\"", "\"ftp://department.example/hours\"" })
        {
            Serve(SomeForms, "{\"title\":\"Lab\",\"description\":\"Help\",\"tutoringLabHoursLink\":" + href + "}");
            using (LabTutors_Form form = new LabTutors_Form())
            {
                // The recorder is set for an address that should not open, and ExpectOpen also
                // clears any earlier log.
                string log = ExpectOpen("http://department.example/never");
                Click(All<LinkLabel>(form).Single());
                // Gives a launched process time to write before the single, non-waiting check.
                Thread.Sleep(300);
                Assert.Null(Opened(log, false));
            }
        }
    }

    [Fact]
    public void TheXButtonHidesEitherWindow()
    {
        Serve(SomeForms, SomeLab);
        foreach (Form form in new Form[] { new Forms_Form(), new LabTutors_Form() })
            using (form)
            {
                // Showing the form first makes Visible true, so the assertion shows that the X
                // button changed it.
                form.Show();
                All<Button>(form).Single(b => b.Text == "X").PerformClick();
                Assert.False(form.Visible);
            }
    }

    [Fact]
    public void AFailingServiceOrBadJsonMakesTheConstructorsThrow()
    {
        File.Delete(service.Json);
        Assert.Throws<WebException>(() => new Forms_Form());
        Assert.Throws<WebException>(() => new LabTutors_Form());
        File.WriteAllText(service.Json, "{\"forms\": [");
        // ThrowsAny also accepts subclasses of JsonException, such as JsonReaderException.
        Assert.ThrowsAny<JsonException>(() => new Forms_Form());
        Assert.ThrowsAny<JsonException>(() => new LabTutors_Form());
    }
}
