// Stands in for the Task Scheduler's Schedule property page (Task.DisplayPropertySheet): a weekly trigger's
// start time and week days.
using System;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace TaskScheduler
{
    internal class ScheduleForm : Form
    {
        private readonly DateTimePicker time = new DateTimePicker { Format = DateTimePickerFormat.Time, ShowUpDown = true, Location = new Point(12, 12), Width = 120, Name = "time" };
        private readonly CheckBox[] days = new CheckBox[7];

        public ScheduleForm(WeeklyTrigger current)
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 120);
            MaximizeBox = MinimizeBox = false;
            var now = DateTime.Now;
            time.Value = current == null ? DateTime.Today.AddHours(now.Hour).AddMinutes(now.Minute) : DateTime.Today.AddHours(current.StartHour).AddMinutes(current.StartMinute);
            Controls.Add(time);
            for (int d = 0; d < 7; d++)
            {
                days[d] = new CheckBox { Text = CultureInfo.CurrentCulture.DateTimeFormat.AbbreviatedDayNames[d], Location = new Point(12 + d * 57, 44), Width = 55, Name = "day" + d,
                                         Checked = current == null ? d == (int)now.DayOfWeek : ((short)current.WeekDays & (1 << d)) != 0 };
                Controls.Add(days[d]);
            }
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(252, 84), Name = "ok" };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(336, 84), Name = "cancel" };
            ok.Click += (s, e) => { if (!days.Any(c => c.Checked)) DialogResult = DialogResult.None; };
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public WeeklyTrigger Trigger
        {
            get
            {
                short mask = 0;
                for (int d = 0; d < 7; d++) if (days[d].Checked) mask |= (short)(1 << d);
                return new WeeklyTrigger((short)time.Value.Hour, (short)time.Value.Minute, (DaysOfTheWeek)mask);
            }
        }
    }
}
