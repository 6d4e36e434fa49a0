// Stands in for the Task Scheduler 1.0 wrapper library (namespace TaskScheduler: ScheduledTasks, Task, TriggerList,
// WeeklyTrigger, DaysOfTheWeek, TaskFlags) as 003 uses it. Only the members 003 calls.
// A task is kept as <name>.job (Key=Value lines) in $MONO_TASKS_PATH, else $MONO_REGISTRY_PATH/tasks, else
// /var/lib/mono/tasks, and handed on to cron: Save writes one crontab line per trigger into the crontab of the
// task's account (crontab -u when that is another local account), tagged "# TaskScheduler:<job file>";
// DeleteTask removes the file and those lines. A .exe program runs under mono with MONO_IOMAP=all and the
// MONO_REGISTRY_PATH of the process that saved the task; its output goes to <name>.log beside the job file.
// The account's password is not kept (cron needs none; Windows sign-in can't be had here).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace TaskScheduler
{
    [Flags]
    public enum DaysOfTheWeek : short
    {
        Sunday = 0x1, Monday = 0x2, Tuesday = 0x4, Wednesday = 0x8, Thursday = 0x10, Friday = 0x20, Saturday = 0x40
    }

    [Flags]
    public enum TaskFlags
    {
        RunOnlyIfLoggedOn = 0x2000
    }

    public abstract class Trigger
    {
        internal abstract string CronTimes();    // the five time fields of a crontab line
        internal abstract string Save();
        internal static Trigger Load(string text)
        {
            var f = text.Split(';');
            return new WeeklyTrigger(short.Parse(f[1]), short.Parse(f[2]), (DaysOfTheWeek)short.Parse(f[3]));
        }
    }

    public class WeeklyTrigger : Trigger
    {
        public WeeklyTrigger(short hour, short minutes, DaysOfTheWeek daysOfTheWeek)
        {
            if (hour < 0 || hour > 23 || minutes < 0 || minutes > 59 || (short)daysOfTheWeek <= 0 || (short)daysOfTheWeek > 0x7F)
                throw new ArgumentOutOfRangeException("daysOfTheWeek", "The trigger's time or days are out of range.");
            StartHour = hour;
            StartMinute = minutes;
            WeekDays = daysOfTheWeek;
        }

        public short StartHour { get; private set; }
        public short StartMinute { get; private set; }
        public DaysOfTheWeek WeekDays { get; private set; }

        private IEnumerable<int> Days() { return Enumerable.Range(0, 7).Where(d => ((short)WeekDays & (1 << d)) != 0); }

        internal override string CronTimes() { return StartMinute + " " + StartHour + " * * " + string.Join(",", Days()); }
        internal override string Save() { return "Weekly;" + StartHour + ";" + StartMinute + ";" + (short)WeekDays; }

        // As the Task Scheduler words a weekly trigger: "At 10:00 PM every Sun, Mon of every week".
        public override string ToString()
        {
            var culture = CultureInfo.CurrentCulture.DateTimeFormat;
            var time = DateTime.Today.AddHours(StartHour).AddMinutes(StartMinute).ToString(culture.ShortTimePattern, culture);
            return "At " + time + " every " + string.Join(", ", Days().Select(d => culture.AbbreviatedDayNames[d])) + " of every week";
        }
    }

    public class TriggerList : IEnumerable
    {
        private readonly List<Trigger> triggers = new List<Trigger>();
        public int Count { get { return triggers.Count; } }
        public Trigger this[int index] { get { return triggers[index]; } }
        public int Add(Trigger trigger) { triggers.Add(trigger); return triggers.Count - 1; }
        internal void Clear() { triggers.Clear(); }
        public IEnumerator GetEnumerator() { return triggers.GetEnumerator(); }
    }

    public class Task : IDisposable
    {
        public enum PropPages { Task = 1, Schedule = 2, Settings = 4, PPG_TASK = 1, PPG_SCHEDULE = 2, PPG_SETTINGS = 4 }

        private readonly string jobFile;

        internal Task(string jobFile)
        {
            this.jobFile = jobFile;
            Triggers = new TriggerList();
            ApplicationName = WorkingDirectory = Parameters = AccountName = "";
        }

        public string Name { get { return Path.GetFileNameWithoutExtension(jobFile); } }
        public string ApplicationName { get; set; }
        public string WorkingDirectory { get; set; }
        public string Parameters { get; set; }
        public string AccountName { get; private set; }
        public TaskFlags Flags { get; set; }
        public TriggerList Triggers { get; private set; }

        public void SetAccountInformation(string accountName, string password)
        {
            AccountName = accountName ?? "";
        }

        internal static Task Load(string jobFile)
        {
            var t = new Task(jobFile);
            foreach (var line in File.ReadAllLines(jobFile))
            {
                int eq = line.IndexOf('=');
                if (eq <= 0) continue;
                var value = line.Substring(eq + 1);
                switch (line.Substring(0, eq))
                {
                    case "ApplicationName": t.ApplicationName = value; break;
                    case "WorkingDirectory": t.WorkingDirectory = value; break;
                    case "Parameters": t.Parameters = value; break;
                    case "AccountName": t.AccountName = value; break;
                    case "Flags": t.Flags = (TaskFlags)int.Parse(value); break;
                    case "Trigger": t.Triggers.Add(Trigger.Load(value)); break;
                }
            }
            return t;
        }

        public void Save()
        {
            var user = Cron.User(AccountName);
            var lines = new List<string> { "ApplicationName=" + ApplicationName, "WorkingDirectory=" + WorkingDirectory, "Parameters=" + Parameters,
                                           "AccountName=" + AccountName, "Flags=" + (int)Flags };
            lines.AddRange(Triggers.Cast<Trigger>().Select(tr => "Trigger=" + tr.Save()));
            Directory.CreateDirectory(Path.GetDirectoryName(jobFile));
            var old = File.Exists(jobFile) ? Load(jobFile) : null;
            if (old != null && Cron.User(old.AccountName) != user) Cron.Remove(Cron.User(old.AccountName), jobFile);
            Cron.Write(user, jobFile, Triggers.Cast<Trigger>().Select(tr => tr.CronTimes() + " " + Command(user)).ToList());
            File.WriteAllLines(jobFile, lines);
        }

        // The shell command of the crontab line: the program with its arguments, from its working folder.
        private string Command(string user)
        {
            var program = ApplicationName.Replace('\\', '/');
            var dir = WorkingDirectory == "" ? Path.GetDirectoryName(program) : WorkingDirectory.Replace('\\', '/');
            var run = new StringBuilder("cd " + Cron.Quote(dir) + " && MONO_IOMAP=all");
            var registry = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH");
            if (!string.IsNullOrEmpty(registry)) run.Append(" MONO_REGISTRY_PATH=" + Cron.Quote(registry));
            run.Append(program.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) ? " mono " : " ").Append(Cron.Quote(program));
            foreach (var arg in Parameters.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)) run.Append(' ').Append(Cron.Quote(arg));
            run.Append(" >>" + Cron.Quote(Path.ChangeExtension(jobFile, ".log")) + " 2>&1");
            // Run only if logged on: only while the account has a login session.
            if ((Flags & TaskFlags.RunOnlyIfLoggedOn) != 0) return "who | grep -q " + Cron.Quote("^" + user + " ") + " && { " + run + "; }";
            return run.ToString();
        }

        // The Schedule page: the time and week days of the task's weekly trigger. True when confirmed with OK.
        public bool DisplayPropertySheet(PropPages pages)
        {
            using (var form = new ScheduleForm(Triggers.Count > 0 ? Triggers[0] as WeeklyTrigger : null))
            {
                form.Text = Name;
                if (form.ShowDialog() != System.Windows.Forms.DialogResult.OK) return false;
                Triggers.Clear();
                Triggers.Add(form.Trigger);
                return true;
            }
        }

        public void Close() { }
        public void Dispose() { Close(); }
    }

    public class ScheduledTasks : IDisposable
    {
        internal static string Folder()
        {
            var dir = Environment.GetEnvironmentVariable("MONO_TASKS_PATH");
            if (!string.IsNullOrEmpty(dir)) return dir;
            var reg = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH");
            return string.IsNullOrEmpty(reg) ? "/var/lib/mono/tasks" : Path.Combine(reg, "tasks");
        }

        private static string JobFile(string name) { return Path.Combine(Folder(), name + ".job"); }

        // Nothing when no task has that name.
        public Task OpenTask(string name)
        {
            return File.Exists(JobFile(name)) ? Task.Load(JobFile(name)) : null;
        }

        public Task CreateTask(string name)
        {
            if (File.Exists(JobFile(name))) throw new ArgumentException("The task already exists.", "name");
            return new Task(JobFile(name));
        }

        public bool DeleteTask(string name)
        {
            var jobFile = JobFile(name);
            if (!File.Exists(jobFile)) return false;
            Cron.Remove(Cron.User(Task.Load(jobFile).AccountName), jobFile);
            File.Delete(jobFile);
            return true;
        }

        public void Dispose() { }
    }

    internal static class Cron
    {
        public static string Quote(string s) { return "'" + s.Replace("'", "'\\''") + "'"; }

        // The local account of a Windows account name ("DOMAIN\user", "user@domain" or "user"); empty: this process's.
        public static string User(string account)
        {
            var user = account ?? "";
            if (user.Contains("\\")) user = user.Substring(user.LastIndexOf('\\') + 1);
            if (user.Contains("@")) user = user.Substring(0, user.IndexOf('@'));
            return user == "" ? Environment.UserName : user;
        }

        private static string Run(string user, string args, string input, bool allowFailure)
        {
            var psi = new ProcessStartInfo("crontab", (user == Environment.UserName ? "" : "-u " + Quote(user) + " ") + args)
            { UseShellExecute = false, RedirectStandardInput = input != null, RedirectStandardOutput = true, RedirectStandardError = true };
            using (var p = Process.Start(psi))
            {
                if (input != null) { p.StandardInput.Write(input); p.StandardInput.Close(); }
                var output = p.StandardOutput.ReadToEnd();
                var error = p.StandardError.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0 && !allowFailure) throw new InvalidOperationException("crontab " + args + " for " + user + ": " + error.Trim());
                return p.ExitCode == 0 ? output : "";
            }
        }

        // The account's crontab without the lines of this job, then the new ones.
        public static void Write(string user, string jobFile, List<string> entries)
        {
            var tag = " # TaskScheduler:" + jobFile;
            var lines = Run(user, "-l", null, true).Split('\n').Where(l => l != "" && !l.EndsWith(tag)).ToList();
            lines.AddRange(entries.Select(e => e.Replace("%", "\\%") + tag));
            Run(user, "-", string.Join("\n", lines) + "\n", false);
        }

        public static void Remove(string user, string jobFile)
        {
            Write(user, jobFile, new List<string>());
        }
    }
}
