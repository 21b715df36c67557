using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using NUnit.Framework;

namespace AppExtsnStartUp.Tests
{
    // AppExtsnStartUp: AppExtsn started with the given folder's AppConfig.dat, and the two ways it
    // stops with "Can't find configuration file path": no AppConfig.dat in the folder, no argument at all.
    [TestFixture]
    public class AppExtsnStartUpTests
    {
        static readonly string RunDir = Environment.GetEnvironmentVariable("RUN");
        static readonly string TempDir = RunDir + "/C:/users/" + Environment.UserName + "/AppData/Local/MelriBex";

        // Shell lines that wait up to the seconds for a window of this title and leave its id in w (the
        // search is repeated, because xdotool ends with BadWindow when a window closes while it looks).
        static string WaitForWindow(string title, int seconds)
        {
            return "t=" + seconds * 5 + "; until w=$(xdotool search --onlyvisible --name '^" + title + "$' 2>/dev/null | head -1); " +
                "[ ${w:-0} -gt 0 ] || [ $t -eq 0 ]; do t=$((t - 1)); sleep 0.2; done; [ ${w:-0} -gt 0 ]";
        }

        // Answers the message box of this title with Return once it shows (xdotool, under Xvfb).
        static Process AnswerDialog(string title)
        {
            return Process.Start("sh", "-c \"" + WaitForWindow(title, 30) + " && sleep 0.5 && timeout 10 xdotool windowfocus --sync $w key Return\"");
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

        // Runs a program of the install folder from the run folder, as run.sh does (Mono splits the
        // arguments as a Unix shell does, where a backslash escapes).
        static Process Run(string exe, string args)
        {
            return Process.Start(new ProcessStartInfo("mono", "\"C:\\Program Files\\MelriBex\\AppExtension\\" + exe + "\" " + args)
                { UseShellExecute = false, WorkingDirectory = RunDir });
        }

        [Test]
        public void Main_StartsAppExtsnWithTheFoldersConfig()
        {
            string[] config = File.ReadAllLines(RunDir + "/C:/Program Files/MelriBex/AppExtension/AppConfig.dat");
            config[9] = "Second Config";
            string folder = ConfigFolder("config-two", string.Join("\n", config));
            // The temp folder as run.sh start lays it out (README).
            string literal = RunDir + @"/C:\users\" + Environment.UserName + @"\AppData\Local\MelriBex";
            Process.Start("rm", "-rf '" + literal + "' '" + literal + @"\AppConfig.tmp'").WaitForExit();
            Process.Start("ln", "-sf '" + literal + @"\AppConfig.tmp' '" + TempDir + "/AppConfig.tmp'").WaitForExit();
            // The folder's copy in the virtual store, which the start removes first; Mono finds it
            // under its literal Windows name and deletes it under the mapped one.
            string store = RunDir + "/C:/users/" + Environment.UserName + "/AppData/Local/VirtualStore/Program Files/config-two";
            Directory.CreateDirectory(store);
            File.WriteAllText(store + "/AppConfig.dat", "");
            Process.Start("ln", "-sfn '" + store + "' '" + RunDir + @"/C:\users\" + Environment.UserName + @"\AppData\Local\VirtualStore\Program Files\config-two'").WaitForExit();
            Run("AppRegstn.exe", "AppExtension0").WaitForExit();
            try
            {
                Run("AppExtsnStartUp.exe", folder.Replace(@"\", @"\\")).WaitForExit();

                Process shown = Process.Start("sh", "-c \"" + WaitForWindow("30 Days Left In Trial - Second Config - Add On", 120) + "\"");
                shown.WaitForExit();
                Assert.That(shown.ExitCode, Is.EqualTo(0), "no window with the folder's caption");
                Assert.That(Directory.Exists(store), Is.False);
            }
            finally
            {
                Process.Start("pkill", "-f AppExtsn.exe").WaitForExit();
            }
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

            Process p = Run("AppExtsnStartUp.exe", "");

            dialog.WaitForExit();
            Assert.That(dialog.ExitCode, Is.EqualTo(0), "no Runtime Error message");
            Assert.That(p.WaitForExit(20000), Is.True);
        }
    }
}
