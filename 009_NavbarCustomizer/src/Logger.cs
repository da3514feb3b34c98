/*
 * Keeps one process-wide logger that writes timestamped, level-tagged lines to a per-day text file
 * in a folder under the user's application data directory. The static constructor fills the shared
 * static settings first and then builds the single instance. That instance's constructor creates
 * the folder and the day's file, prunes old files only when it makes a new day file, and writes a
 * start entry. Every public Log and LogAndPrompt overload goes through WriteLog, which appends one
 * line per call. LogAndPrompt also shows the text in a message box whose caption is the decoded
 * flag string.
 */
using System;
using System.IO;
using System.Windows.Forms;

using Core.Hashing;

namespace NavbarCustomizer
{
    public sealed class Logger
    {
        private static String GlobalLogFlag;
        private static int MaxLogAgeDays;
        private static String AppDataPath;
        /// <summary>
        /// Set only by the instance constructor; if that fails before assigning it, every later
        /// WriteLog fails inside its own catch and nothing is written.
        /// </summary>
        private static String LogPath;

        /// <summary>
        /// The single instance, built once by the static constructor and returned by GetInstance.
        /// </summary>
        private static readonly Logger instance;

        public static Logger GetInstance { get { return instance; } }

        /// <summary>
        /// The fields are set before the instance is built because the constructor reads
        /// AppDataPath, GlobalLogFlag and MaxLogAgeDays.
        /// </summary>
        static Logger()
        {
            GlobalLogFlag = GetStringByIndex(280);
            MaxLogAgeDays = 48;
            AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + GetStringByIndex(316);
            instance = new Logger();
        }

        private Logger()
        {
            try
            {
                if (!Directory.Exists(AppDataPath))
                {
                    Directory.CreateDirectory(AppDataPath);
                }

                LogPath = AppDataPath + "\\" + this.GetLogFileName();

                if (!File.Exists(LogPath))
                {
                    // File.Create returns an open stream; closing it at once releases the handle
                    // before WriteAllText reopens the file.
                    File.Create(LogPath).Close();

                    File.WriteAllText(LogPath, GetStringByIndex(6) + GlobalLogFlag + GetStringByIndex(42));

                    // Pruning runs only when the day's file did not yet exist, so at most once per
                    // new day file.
                    this.DeleteOldLogs();
                }

                // Runs on every instance creation, so once per process, whether the file is new or
                // already existed.
                File.AppendAllText(LogPath, "/");
                this.WriteLog(GetStringByIndex(108), LogLevel.INFO);
            }
            catch
            {

            }
        }

        private static String GetStringByIndex(int index)
        {
            return (String)CryptoHelpers.DecodeStringById(index);
        }

        private void DeleteOldLogs()
        {
            String[] files = Directory.GetFiles(AppDataPath);

            for (int i = 0; i < files.Length; i++)
            {
                String filename = files[i];

                // GetCreationTime and GetFileName sit outside the per-file try, so an error here
                // ends the whole loop and is caught by the constructor.
                DateTime creationDate = File.GetCreationTime(filename);
                String log_filename = Path.GetFileName(filename);

                try
                {
                    // Only files older than MaxLogAgeDays days (48) by creation time are removed; for
                    // example, on the 60th day a file created on day 10 is deleted, one created on
                    // day 15 is kept.
                    if (DateTime.Now - TimeSpan.FromDays(MaxLogAgeDays) > creationDate) //Delete logs older than MaxLogAgeDays days
                    {
                        // Case-insensitive prefix match, so other files in the same folder are
                        // never deleted, however old.
                        if (log_filename.StartsWith(GlobalLogFlag + "Log_", true, new System.Globalization.CultureInfo("en-US")))
                        {
                            File.Delete(filename);
                        }
                    }
                }
                catch
                {

                }
            }
        }

        public String GetLogsFolder()
        {
            return AppDataPath;
        }

        private String GetLogFileName()
        {
            String timestamp = "";
            try
            {
                DateTime dt = DateTime.Now;
                // Month and day are not zero-padded: month 3, day 7 gives the flag, then
                // "Log_3.7.", the year and ".txt".
                timestamp = GlobalLogFlag + "Log_" + dt.Date.Month + "." + dt.Date.Day + "." + dt.Date.Year + ".txt";
            }
            catch
            {
            }

            return timestamp;
        }

        private void WriteLog(String text, LogLevel level)
        {
            try
            {
                // A text such as a\b is logged as a/b.
                text = text.Replace("\\", "/");

                DateTime dt;
                String date = "", message = "";

                dt = DateTime.Now;
                // Date and time use the current culture's short-date and long-time formats.
                date = "[" + dt.ToShortDateString() + " " + dt.ToLongTimeString() + "]";
                message = "[" + level.ToString() + "]";

                // Opens in append mode and closes the file after each line.
                using (var sw = new StreamWriter(LogPath, true))
                    sw.WriteLine(date + message + text);
            }
            catch
            {

            }
        }

        public void Log(String text)
        {
            this.WriteLog(text, LogLevel.INFO);
        }

        public void Log(String text, LogLevel level)
        {
            this.WriteLog(text, level);
        }

        public void LogAndPrompt(String text, LogLevel level, MessageBoxIcon icon)
        {
            this.WriteLog(text, level);
            // The message box appears only after the line has been written.
            MessageBox.Show(text, GlobalLogFlag, MessageBoxButtons.OK, icon);
        }

        public void LogAndPrompt(String text, LogLevel level)
        {
            this.WriteLog(text, level);
            // This overload and the next default the icon to Information; the next one also
            // defaults the level to INFO.
            MessageBox.Show(text, GlobalLogFlag, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public void LogAndPrompt(String text)
        {
            this.WriteLog(text, LogLevel.INFO);
            MessageBox.Show(text, GlobalLogFlag, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
}
