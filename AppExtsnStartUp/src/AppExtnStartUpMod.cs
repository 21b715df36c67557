/*
 * Starts a companion program with a per-folder configuration. The folder comes from the command
 * line: its copy under the user's VirtualStore is removed, the app's folder under AppData\Local is
 * wiped and recreated, and the folder's AppConfig.dat is copied there as AppConfig.tmp. Main calls
 * TransferFiles twice, first to delete only, then to copy. The static NoFilePathFlag carries a
 * failed copy back to Main so the launch is skipped.
 */
using Microsoft.VisualBasic;
using System;
using System.IO;
using System.Reflection;

namespace AppExtsnStartUp
{
    internal static class AppExtnStartUpMod
    {
        static string AppPath;
        /// <summary>
        /// Set only by TransferFiles when the copy fails, read by Main, and never reset.
        /// </summary>
        static bool NoFilePathFlag;
        /// <summary>
        /// Main entry point for the application.
        /// </summary>
        [STAThread()]
        public static void Main()
        {
            // Command() holds everything after the program name, so an empty value means no folder
            // was given; Main then just shows the error and ends.
            if (Interaction.Command() == "")
            {
            strMsg = "Can't find configuration file path." + "\n" +
            "Check File Path & Try Again.";
                Interaction.MsgBox(strMsg, MsgBoxStyle.Critical, "Runtime Error");
            }
            else
            {
                TransferFiles(Interaction.Command(), @"VirtualStore\Program Files", false);

                string strTmpFld = @"C:\users\" + Environment.UserName + @"\AppData\Local\MelriBex";
                if (System.IO.Directory.Exists(strTmpFld))
                {
                    string[] files = System.IO.Directory.GetFiles(strTmpFld, "*.*", System.IO.SearchOption.AllDirectories);
                    foreach (var filePath in files)
                    {
                        System.IO.File.Delete(filePath);
                    }
                    System.IO.Directory.Delete(strTmpFld, true);
                }

                TransferFiles(Interaction.Command(), "MelriBex", AppFolderFlag: true);
                if (NoFilePathFlag) return;
                // Cuts the entry assembly's path at its last backslash, e.g. "C:\X\Start.exe"
                // (backslash at 5) gives Mid(1, 4) = "C:\X".
                AppPath = Strings.Trim(Strings.Mid(
                    Assembly.GetEntryAssembly().Location, 1,
                    Strings.InStrRev(Assembly.GetEntryAssembly().Location, @"\", -1, Microsoft.VisualBasic.CompareMethod.Text) - 1));
                strCMD = " \"AESGHTUYWMYZOQUSTUVSTXVZX\"";
                AppPath = AppPath + @"\AppExtsn.exe";
                Interaction.Shell("\"" + AppPath + "\" " + strCMD, Microsoft.VisualBasic.AppWinStyle.NormalFocus, false, -1);
            }
        }

        public static string TransferFiles(string AppPath, string fldrspec, bool AppFolderFlag)
        {
            FileInfo fi;
            string strTmpFile = "";
            string NoAppFldr = Strings.Mid(AppPath, Strings.InStrRev(AppPath, @"\", -1, Microsoft.VisualBasic.CompareMethod.Text), Strings.Len(AppPath));
            string CopySourceFile = AppPath + @"\AppConfig.dat";
            if (AppFolderFlag)
            {
                fldrspec = @"C:\users\" + Environment.UserName + @"\AppData\Local\" + fldrspec;
                if (!System.IO.Directory.Exists(fldrspec)) System.IO.Directory.CreateDirectory(fldrspec);
            }
            else
            {
                fldrspec = @"C:\users\" + Environment.UserName + @"\AppData\Local\" + fldrspec + NoAppFldr;
                if (System.IO.Directory.Exists(fldrspec)) System.IO.Directory.Delete(fldrspec, true);
                // In this mode it only deletes, and Main ignores the null.
                return null;
            }
            strTmpFile = fldrspec + @"\AppConfig.tmp";
            fi = new FileInfo(strTmpFile);
            if (!fi.Exists & System.IO.Directory.Exists(fldrspec))
            {
                var SourceFile = new FileInfo(CopySourceFile);
                if (AppFolderFlag)
                    try
                    {
                        SourceFile.CopyTo(fldrspec + @"\AppConfig.tmp", overwrite: true);
                    }
                    catch (IOException)
                    {
                        // A missing AppConfig.dat throws FileNotFoundException, an IOException, so
                        // it lands here and stops the launch.
                        NoFilePathFlag = true;
                        strMsg = "Can't find configuration file path." + "\n" +
                        "Check File Path & Try Again.";
                        Interaction.MsgBox(strMsg, MsgBoxStyle.Critical, "Runtime Error");
                    }
            }
            return strTmpFile;
        }
        static string strCMD;
        static string strMsg;
    }
}
