/*
 * Copies a Schedule into the controls of a schedule editor and reads the edited controls back into
 * a Schedule. On first load, Page_Load fills the two duration combo stores, or hides the
 * repetition controls when ShowRepetition is off. OnBeforeShow resets every control and then, for
 * a given schedule, fills in its boundaries, its day, week or month settings and its repetition.
 * OnOK reads the same controls back and validates the boundaries and week days. Combo items hold
 * DurationType values as integer text: SetDuration and the defaults write that text, and
 * GetDuration parses it. Week checkboxes and DayOfWeek values are paired by index through
 * GetChecksAndDays.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

using Coolite.Ext.Web;

using EvneNo.Scheduling;
using EvneNo.Server.Data;

namespace EvneNo.Console.Dialogs
{
    public partial class ScheduleControl : UserControl
    {
        /// <summary>
        /// Length of both arrays from GetChecksAndDays and the bound of every loop over the week
        /// checkboxes.
        /// </summary>
        private const int DaysInWeek = 7;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                if (ShowRepetition)
                {
                    // Each pair carries the enum's integer value in First and its name in Second,
                    // so the combos show lower-cased names and keep the number as the item value.
                    var repetitionValues = EnumUtility.GetValuesAsList<DurationType>();
                    Func<IntStringPair, object> toModelItem =
                        p =>
                        new {
                            Text = p.Second.ToLower(),
                            Value = p.First
                        };
                    durationStore.DataSource = repetitionValues.Select(toModelItem);
                    durationStore.DataBind();

                    // The repeat store leaves out Indifinitely because OnOK takes .Value of the
                    // interval, and GetDuration returns null for that type.
                    repeatStore.DataSource = repetitionValues.Where(p => p.First != (int)DurationType.Indifinitely).Select(toModelItem);
                    repeatStore.DataBind();
                }
                else
                {
                    // A chained assignment hides the field set and both stores together.
                    repetitionFieldSet.Visible =
                    repeatStore.Visible =
                    durationStore.Visible = false;
                }
            }
        }

        public string ParentJsPage { get; set; }

        /// <summary>
        /// The member order fixes the values 0 to 3 stored as combo item text, so reordering
        /// changes which item SetDuration and the OnBeforeShow defaults select.
        /// </summary>
        enum DurationType
        {
            Indifinitely,
            Minutes,
            Hours,
            Days
        };

        /// <summary>
        /// Read in Page_Load, OnBeforeShow and OnOK; when false, the repetition controls are hidden
        /// and never filled or read.
        /// </summary>
        public bool ShowRepetition { get; set; }

        /// <summary>
        /// Parallel arrays: index 0 is Sunday and index 6 is Saturday, so checks[i] stands for
        /// days[i].
        /// </summary>
        private void GetChecksAndDays(out Checkbox[] checks, out DayOfWeek[] days)
        {
            checks
            = new[] { 
                sunCheckbox,
                monCheckbox, 
                tueCheckbox,
                wedCheckbox,
                thuCheckbox,
                friCheckbox,
                satCheckbox };

            days = new[] {                 
                DayOfWeek.Sunday, 
                DayOfWeek.Monday, 
                DayOfWeek.Tuesday, 
                DayOfWeek.Wednesday, 
                DayOfWeek.Thursday, 
                DayOfWeek.Friday, 
                DayOfWeek.Saturday };
        }

        /// <summary>
        /// Splits the value into a date at midnight and an hours-and-minutes time, dropping
        /// seconds, so 14:30:45 shows as 14:30. A null value clears both fields.
        /// </summary>
        private void SetDateTime(DateTime? dateTime, DateField dateField, TimeField timeField)
        {
            if (dateTime != null)
            {
                DateTime serverDateTime = dateTime.Value;
                dateField.SelectedDate = new DateTime(
                    serverDateTime.Year, serverDateTime.Month, serverDateTime.Day);
                timeField.SelectedTime = new TimeSpan(serverDateTime.Hour, serverDateTime.Minute, 0);
            }
            else
            {
                dateField.Clear();
                timeField.Clear();
            }
        }

        /// <summary>
        /// Rebuilds the value as the date at midnight plus the selected time. With no date the
        /// result is null, even if a time is set. The sync-time checkbox makes the result UTC,
        /// otherwise the kind is unspecified, and OnBeforeShow reads that kind back to restore the
        /// checkbox.
        /// </summary>
        private DateTime? GetBoundary(DateField dateField, TimeField timeField)
        {
            DateTime boundary = dateField.SelectedDate;
            if (dateField.IsNull)
            {
                return null;
            }
            boundary = new DateTime(boundary.Year, boundary.Month, boundary.Day, 0, 0, 0, 
                syncTimeCheckBox.Checked ? DateTimeKind.Utc : DateTimeKind.Unspecified);
            if (!timeField.IsNull)
            {
                boundary = boundary.Add(timeField.SelectedTime);
            }
            return boundary;
        }

        /// <summary>
        /// Shows the largest whole unit: 2 days gives 2 Days, 3 hours gives 3 Hours, and 90
        /// minutes, not a whole hour, gives 90 Minutes. A null duration selects Indifinitely and
        /// hides the number field.
        /// </summary>
        private void SetDuration(TimeSpan? duration, NumberField numberField, ComboBox typeComboBox)
        {
            DurationType type;
            if (duration != null)
            {
                // Days above 0 with no leftover ticks means whole days; 36 hours has Days 1 but a
                // leftover, so it falls through to Hours as 36.
                if (duration.Value.Days > 0 && duration.Value.Ticks % TimeSpan.TicksPerDay == 0)
                {
                    numberField.Number = duration.Value.Days;
                    type = DurationType.Days;
                }
                else if (duration.Value.Ticks >= TimeSpan.TicksPerHour && duration.Value.Ticks % TimeSpan.TicksPerHour == 0)
                {
                    numberField.Number = (int)duration.Value.TotalHours;
                    type = DurationType.Hours;
                }
                else
                {
                    // The int cast truncates any seconds.
                    numberField.Number = (int)duration.Value.TotalMinutes;
                    type = DurationType.Minutes;
                }
            }
            else
            {
                type = DurationType.Indifinitely;
                numberField.Hide();
            }
            typeComboBox.SelectedItem.Value = ((int)type).ToString();
        }

        /// <summary>
        /// Inverse of SetDuration; the number is truncated to int and ignored for Indifinitely.
        /// </summary>
        private TimeSpan? GetDuration(NumberField numberField, ComboBox typeComboBox)
        {
            int unitCount = (int)numberField.Number;
            switch ((DurationType)int.Parse(typeComboBox.SelectedItem.Value))
            {
                case DurationType.Indifinitely:
                    return null;
                case DurationType.Days:
                    return new TimeSpan(unitCount, 0, 0, 0);
                case DurationType.Hours:
                    return new TimeSpan(unitCount, 0, 0);
                case DurationType.Minutes:
                    return new TimeSpan(0, unitCount, 0);
                    
            }
            // Reached when the combo value parses to a number outside DurationType; non-numeric
            // text throws earlier, from int.Parse.
            throw new ApplicationException("Unknown duration type.");
        }

        /// <summary>
        /// Every control is reset first so nothing from an earlier schedule remains; the repetition
        /// defaults are every 30 minutes for 1 day.
        /// </summary>
        public void OnBeforeShow(Schedule schedule)
        {
            dayRecurNumberField.Number = 1;
            weekRecurNumberField.Number = 1;
            dayOfWeekCheckBoxGroup.CheckedItems.ForEach(c => c.Checked = false);            
            monthsTriggerField.Text = string.Empty;
            daysTriggerField.Text = string.Empty;
            typeRadioGroup.CheckedItems.ForEach(r => r.Checked = false);

            if (ShowRepetition)
            {
                repeatNumberField.Number = 30;
                repeatComboBox.SelectedItem.Value = ((int)DurationType.Minutes).ToString();

                durationNumberField.Number = 1;
                durationComboBox.SelectedItem.Value = ((int)DurationType.Days).ToString();
            }

            if (schedule != null)
            {
                SetDateTime(schedule.StartBoundary, startDateField, startTimeField);
                SetDateTime(schedule.EndBoundary, endDateField, endTimeField);

                // The UTC flag comes from the start boundary, or else the end; with neither,
                // default(DateTime) has unspecified kind, so the box is cleared.
                syncTimeCheckBox.Checked = (schedule.StartBoundary ?? schedule.EndBoundary 
                    ?? default(DateTime)).Kind == DateTimeKind.Utc;

                switch (schedule.CurrentScheduleType)
                {
                    case ScheduleType.ScheduleByDay:
                        if (schedule.ScheduleByDay.IsRunOnce)
                        {
                            onceRadio.Checked = true;
                        }
                        else
                        {
                            dailyRadio.Checked = true;
                            dayRecurNumberField.Number = schedule.ScheduleByDay.DaysInterval;
                        }
                        break;
                    case ScheduleType.ScheduleByWeek:
                        weeklyRadio.Checked = true;
                        weekRecurNumberField.Number = schedule.ScheduleByWeek.WeeksInterval;
                        Checkbox[] checks;
                        DayOfWeek[] days;
                        GetChecksAndDays(out checks, out days);
                        for (int i = 0; i < DaysInWeek; i++)
                        {
                            checks[i].Checked = schedule.ScheduleByWeek.DaysOfWeek.Contains(days[i]);
                        }
                        break;
                    case ScheduleType.ScheduleByMonth:
                        monthlyRadio.Checked = true;
                        // Sorted so the all-days test can check the first and last entries and the
                        // text lists days in ascending order.
                        List<int> monthDays = schedule.ScheduleByMonth.DaysOfMonth;
                        monthDays.Sort();
                        // The full set 1 to 31 shows as an empty field, which OnOK turns back into
                        // every day.
                        if (monthDays.Count == 31
                            && monthDays[0] == 1
                            && monthDays[30] == 31)
                        {
                            daysTriggerField.Text = string.Empty;
                        }
                        else
                        {
                            // Values above 31 are shown by their SpecialDays name; values up to 31
                            // are shown as numbers.
                            daysTriggerField.Text =
                            monthDays.Join(",", day =>
                                day <= 31 
                                 ? day.ToString()
                                 : EnumUtility.GetNameFromValue((SpecialDays)day));
                        }
                        var months = schedule.ScheduleByMonth.Months;
                        // Twelve months show as empty, which OnOK reads as every month; otherwise
                        // each month is written as the first three letters of its name, the keys
                        // OnOK looks up.
                        if (months.Count == 12)
                        {
                            monthsTriggerField.Text = string.Empty;
                        }
                        else
                        {
                            months.Sort();
                            monthsTriggerField.Text = months.Join(",", 
                                    month => EnumUtility.GetNameFromValue(month).Substring(0, 3));
                        }
                        break;
                    case ScheduleType.None:
                        break;
                    default:
                        throw new ApplicationException("Invalid schedule type.");
                }

                if (ShowRepetition)
                {
                    if (schedule.Repetition != null)
                    {
                        repetitionFieldSet.Expand();
                        SetDuration(schedule.Repetition.Interval, repeatNumberField, repeatComboBox);
                        SetDuration(schedule.Repetition.Duration, durationNumberField, durationComboBox);
                    }
                    else
                    {
                        repetitionFieldSet.Collapse();
                    }
                }
            }
            else
            {
                syncTimeCheckBox.Checked = false;
                startDateField.Clear();
                endDateField.Clear();
                startTimeField.Clear();
                endTimeField.Clear();
                // A new schedule starts with the first radio of the type group selected.
                typeRadioGroup.Items[0].Checked = true;
                repetitionFieldSet.Collapse();
            }
        }

        /// <summary>
        /// Sets the boundaries, the member for the chosen schedule type and, when repetition is
        /// shown and expanded, the repetition; validation failures throw InformationException.
        /// </summary>
        public void OnOK(Schedule schedule)
        {
            schedule.StartBoundary = GetBoundary(startDateField, startTimeField);
            schedule.EndBoundary = GetBoundary(endDateField, endTimeField);
            // Compared only when both boundaries are set; equal boundaries pass.
            if (schedule.StartBoundary != null && schedule.EndBoundary != null
                && schedule.StartBoundary > schedule.EndBoundary)
            {
                throw new InformationException("The start boundary cannot be greater than the end boundary.");
            }

            if (onceRadio.Checked)
            {
                // A days interval of 0 stands for the once option, as opposed to the daily
                // recurrence below.
                schedule.ScheduleByDay = new ScheduleByDay { DaysInterval = 0 };
            }
            else if (dailyRadio.Checked)
            {
                schedule.ScheduleByDay = new ScheduleByDay { DaysInterval = (int)dayRecurNumberField.Number };
            }
            else if (weeklyRadio.Checked)
            {
                schedule.ScheduleByWeek = new ScheduleByWeek { WeeksInterval = (int)weekRecurNumberField.Number };
                Checkbox[] checks;
                DayOfWeek[] days;
                GetChecksAndDays(out checks, out days);
                for (int i = 0; i < DaysInWeek; i++)
                {
                    if (checks[i].Checked)
                    {
                        schedule.ScheduleByWeek.DaysOfWeek.Add(days[i]);
                    }
                }
                // Thrown after ScheduleByWeek has already been assigned to the schedule.
                if (schedule.ScheduleByWeek.DaysOfWeek.Count == 0)
                {
                    throw new InformationException("At least one week day needs to be selected.");
                }
            }
            else if (monthlyRadio.Checked)
            {
                schedule.ScheduleByMonth = new ScheduleByMonth();
                var days = daysTriggerField.Text.Trim();
                // An empty days field means every day 1 to 31, the same set OnBeforeShow shows as
                // empty.
                if (string.IsNullOrEmpty(days))
                {
                    for (int i = 1; i <= 31; i++)
                    {
                        schedule.ScheduleByMonth.DaysOfMonth.Add(i);
                    }
                }
                else
                {
                    foreach (var day in days.Split(','))
                    {
                        int value;
                        // A non-numeric entry is parsed as a SpecialDays name, matching how
                        // OnBeforeShow writes values above 31.
                        if (!int.TryParse(day, out value))
                        {
                            value = (int)EnumUtility.Parse<SpecialDays>(day);
                        }
                        schedule.ScheduleByMonth.DaysOfMonth.Add(value);
                    }
                }

                var months = monthsTriggerField.Text.Trim();
                if (string.IsNullOrEmpty(months))
                {
                    foreach (Month month in Enum.GetValues(typeof(Month)))
                    {
                        schedule.ScheduleByMonth.Months.Add(month);
                    }
                }
                else
                {
                    // Keys are the first three letters of each month name. An entry must match a
                    // key exactly, including case and without surrounding spaces, or the indexer
                    // below throws.
                    var monthsByName = new Dictionary<string, Month>();
                    foreach (var month in EnumUtility.GetValuesAsList<Month>())
                    {
                        monthsByName[month.Second.Substring(0, 3)] = (Month)month.First;
                    }
                    foreach (var month in months.Split(','))
                    {
                        schedule.ScheduleByMonth.Months.Add(monthsByName[month]);
                    }
                }
            }
            else
            {
                throw new ApplicationException("The schedule type was not recognized.");
            }

            // A collapsed section writes no repetition. The interval uses .Value because the
            // repeat combo offers no Indifinitely item, while the duration may stay null for an
            // indefinite run.
            if (ShowRepetition && !repetitionFieldSet.Collapsed)
            {
                schedule.Repetition =
                    new Repetition
                    {
                        Interval = GetDuration(repeatNumberField, repeatComboBox).Value,
                        Duration = GetDuration(durationNumberField, durationComboBox)
                    };
            }
        }
    }
}
