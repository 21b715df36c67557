using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using NUnit.Framework;

namespace AppExtsnStartUp.Tests
{
    // AppExtsnStartUp: the temp copy of the given folder's AppConfig.dat, and the two ways it stops
    // with "Can't find configuration file path": no AppConfig.dat in the folder, no argument at all.
    [TestFixture]
    public class AppExtsnStartUpTests
    {
        static readonly string RunDir = Environment.GetEnvironmentVariable("RUN");
        static readonly string TempDir = RunDir + "/C:/users/" + Environment.UserName + "/AppData/Local/MelriBex";

        // Answers the message box of this title with Return once it shows (xdotool, under Xvfb).
        static Process AnswerDialog(string title)
        {
            return Process.Start("sh", "-c \"w=$(timeout 30 xdotool search --onlyvisible --sync --name '^" + title +
                "$' | head -1) && sleep 0.5 && xdotool windowfocus --sync $w key Return\"");
        }

        static string ConfigFolder(string name, string config)
        {
            Directory.CreateDirectory(TempDir);
            File.Delete(TempDir + "/AppConfig.tmp");
            // The folder as a user gives it, on the run folder's drive.
            Directory.CreateDirectory(RunDir + "/C:/" + name);
            if (config != null) File.WriteAllText(RunDir + "/C:/" + name + "/AppConfig.dat", config);
            return @"C:\" + name;
        }

        [Test]
        public void TransferFiles_CopiesTheFoldersConfigIntoTheTempFolder()
        {
            string folder = ConfigFolder("config-two", "0\ndefault\nsecond folder\n");

            string tmp = AppExtnStartUpMod.TransferFiles(folder, "MelriBex", true);

            Assert.That(tmp, Is.EqualTo(@"C:\users\" + Environment.UserName + @"\AppData\Local\MelriBex\AppConfig.tmp"));
            Assert.That(File.ReadAllText(TempDir + "/AppConfig.tmp"), Is.EqualTo("0\ndefault\nsecond folder\n"));
        }

        [Test]
        public void TransferFiles_WithNoConfigInTheFolder_SaysSoAndStopsMain()
        {
            string folder = ConfigFolder("config-none", null);
            Process dialog = AnswerDialog("Runtime Error");

            AppExtnStartUpMod.TransferFiles(folder, "MelriBex", true);

            dialog.WaitForExit();
            Assert.That(dialog.ExitCode, Is.EqualTo(0), "no Runtime Error message");
            FieldInfo flag = typeof(AppExtnStartUpMod).GetField("NoFilePathFlag", BindingFlags.NonPublic | BindingFlags.Static);
            Assert.That(flag.GetValue(null), Is.True);
            Assert.That(File.Exists(TempDir + "/AppConfig.tmp"), Is.False);
        }

        [Test]
        public void Main_WithNoArgument_SaysItCantFindTheConfigPath()
        {
            Process dialog = AnswerDialog("Runtime Error");

            Process p = Process.Start(new ProcessStartInfo("mono", "\"C:\\Program Files\\MelriBex\\AppExtension\\AppExtsnStartUp.exe\"")
                { UseShellExecute = false, WorkingDirectory = RunDir });

            dialog.WaitForExit();
            Assert.That(dialog.ExitCode, Is.EqualTo(0), "no Runtime Error message");
            Assert.That(p.WaitForExit(20000), Is.True);
        }
    }
}
