/*
 * Runs the launcher's Main by reflection inside a temporary working directory and checks both of
 * its outcomes. With EDGE\EDGE.exe present below that directory, the program is started. Without
 * it, an error is printed and the launcher waits for one line of input. SetUp saves the current
 * directory and both console streams before switching the directory. TearDown restores all three
 * before deleting the folder, so a redirected console or changed directory does not carry into
 * other tests.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Reflection;
using System.Threading;
using Microsoft.CSharp;
using NUnit.Framework;

namespace Start_EDGE.Tests
{
    [TestFixture]
    public class LauncherTests
    {
        private string _workDir;
        private string _oldDir;
        private TextWriter _oldOut;
        private TextReader _oldIn;

        [SetUp]
        public void SetUp()
        {
            _workDir = Path.Combine(Path.GetTempPath(), "start_edge_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_workDir);
            _oldDir = Environment.CurrentDirectory;
            _oldOut = Console.Out;
            _oldIn = Console.In;
            // The executable is placed relative to this directory, so the launcher must find it
            // from here.
            Environment.CurrentDirectory = _workDir;
        }

        [TearDown]
        public void TearDown()
        {
            Environment.CurrentDirectory = _oldDir;
            Console.SetOut(_oldOut);
            Console.SetIn(_oldIn);
            try { Directory.Delete(_workDir, true); } catch (IOException) { }
        }

        // The launcher's own entry point, as the runtime calls it.
        private static void RunLauncher()
        {
            // Main is private and static and takes a string array, so it is reached by reflection
            // with an empty argument list. Any exception it throws comes back wrapped in
            // TargetInvocationException.
            Assembly.Load("Start_EDGE").GetType("Start_EDGE.Program")
                .GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { new string[0] });
        }

        [Test]
        public void StartsEdgeExecutableBelowWorkingDirectory()
        {
            string marker = Path.Combine(_workDir, "started.txt");
            Directory.CreateDirectory(Path.Combine(_workDir, "EDGE"));
            // Compiles a tiny program into EDGE\EDGE.exe whose only action is to write the marker
            // file. The file's appearance proves the launcher started it.
            var result = new CSharpCodeProvider().CompileAssemblyFromSource(
                new CompilerParameters { GenerateExecutable = true, OutputAssembly = Path.Combine(_workDir, "EDGE", "EDGE.exe") },
                "class P { static void Main() { System.IO.File.WriteAllText(@\"" + marker + "\", \"started\"); } }");
            Assert.That(result.Errors.HasErrors, Is.False);

            RunLauncher();

            // The started process runs on its own, so the test polls up to 100 times at 100 ms,
            // about ten seconds, for the marker.
            for (int i = 0; i < 100 && !File.Exists(marker); i++)
                Thread.Sleep(100);
            Assert.That(File.Exists(marker), "EDGE.exe was not started");
        }

        [Test]
        public void PrintsErrorAndWaitsForEnterWithoutEdgeExecutable()
        {
            var output = new StringWriter();
            // A single newline plays the user pressing Enter.
            var input = new StringReader(Environment.NewLine);
            Console.SetOut(output);
            Console.SetIn(input);

            RunLauncher();

            Assert.That(output.ToString(), Does.StartWith("Error: Unable to find EDGE executable"));
            Assert.That(output.ToString(), Does.Contain("Press ENTER to close this window"));
            // Peek returns -1 only once the reader is used up, which shows the launcher consumed
            // that line.
            Assert.That(input.Peek(), Is.EqualTo(-1), "the launcher did not read the ENTER line");
        }
    }
}
