using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using _pelvetro;

namespace dba2csv;

/// <summary>
/// The program's shared state, the conversion of a Date Book archive (shared/dba-format.md) into
/// occurrences, the CSV shown from them, and the trial licence.
/// </summary>
public static class Globals
{
    /// <summary>
    /// The program's folder in the user's application-data folder, ending with a separator.
    /// </summary>
    public static string AppFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "dba2csv") + Path.DirectorySeparatorChar;
    public static string FilePath;
    public static string FileName;
    public static byte[] FileBytes;
    public static bool NewFile;
    public static bool LastSimRecur;
    public static decimal LastNumRecur;
    public static bool LastDst;
    public static bool ConvertDst;
    public static bool DateFilter;
    public static DateTime FirstDate;
    public static DateTime LastDate;
    public static double GmtAdjust;
    /// <summary>
    /// The category id whose occurrences are shown; 0 shows all.
    /// </summary>
    public static int CategoryFilter;
    /// <summary>
    /// The file's categories in file order, as the category list shows them.
    /// </summary>
    public static List<Category> Categories = new List<Category>();

    /// <summary>
    /// Whether untimed entries are written as all-day events; stored in the user settings.
    /// </summary>
    public static bool AllDayEvents
    {
        get { return MySettings.Default.AllDayEvents; }
        set
        {
            MySettings.Default.AllDayEvents = value;
            MySettings.Default.Save();
        }
    }

    internal static string LicenceFile => AppFolder + StringTable.Get(-376801977);

    /// <summary>
    /// The text a new licence file holds.
    /// </summary>
    public static string TrialInfo => "Trial licence, first started " + DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);

    private static readonly DateTime Epoch = new DateTime(1970, 1, 1);
    private static readonly byte[] VersionTag = { 0x00, 0x01, 0x42, 0x44 };
    private static readonly int[] FieldTypes = { 1, 1, 1, 3, 1, 5, 1, 5, 6, 6, 1, 6, 1, 1, 8 };
    private static readonly Encoding Windows1252 = Encoding.GetEncoding(1252);

    private class Occurrence
    {
        public string Description;
        public string Note;
        public int Category;
        public bool Private;
        public bool Untimed;
        public DateTime Start;
        public DateTime End;

        public Occurrence At(DateTime start)
        {
            Occurrence moved = (Occurrence)MemberwiseClone();
            moved.Start = start;
            moved.End = start + (End - Start);
            return moved;
        }
    }

    private static List<Occurrence> occurrences = new List<Occurrence>();
    private static int entries;

    /// <summary>
    /// Reads FileBytes into Categories and the occurrences that ShowResults writes. Runs on the
    /// worker thread and touches no control. Data it cannot read is logged, and the records read
    /// before it stand.
    /// </summary>
    public static void ConvertFile(BackgroundWorker worker, bool simRecur, int numRecur, DoWorkEventArgs e)
    {
        List<Occurrence> read = new List<Occurrence>();
        string place = "header";
        entries = 0;
        Categories = new List<Category>();
        try
        {
            BinaryReader reader = new BinaryReader(new MemoryStream(FileBytes));
            if (!reader.ReadBytes(VersionTag.Length).SequenceEqual(VersionTag))
            {
                throw new InvalidDataException("not a Date Book archive");
            }
            ReadText(reader);
            ReadText(reader);
            reader.ReadInt32();
            int categoryCount = reader.ReadInt32();
            for (int index = 0; index < categoryCount; index++)
            {
                reader.ReadInt32();
                int id = reader.ReadInt32();
                reader.ReadInt32();
                Categories.Add(new Category(id, ReadText(reader)));
                ReadText(reader);
            }
            // Resource id, fields per row and the three positions, then the field types.
            reader.ReadBytes(5 * 4);
            reader.ReadBytes(2 * reader.ReadInt16());
            int records = reader.ReadInt32() / FieldTypes.Length;
            for (int record = 0; record < records; record++)
            {
                if (worker.CancellationPending)
                {
                    e.Cancel = true;
                    break;
                }
                place = "record " + (record + 1);
                read.AddRange(ReadRecord(reader, simRecur, numRecur));
                entries++;
                worker.ReportProgress((record + 1) * 100 / records);
            }
        }
        catch (Exception ex)
        {
            File.AppendAllText(AppFolder + StringTable.Get(-376801906), DateTime.Now.ToString("s") + " " + FilePath + ", " + place + ": " + ex.Message + Environment.NewLine);
        }
        foreach (Occurrence o in read.Where(o => ConvertDst && !o.Untimed))
        {
            o.Start = ToUkTime(o.Start);
            o.End = ToUkTime(o.End);
        }
        occurrences = read;
    }

    /// <summary>
    /// One record's occurrences: the record itself, and when simRecur is set and it repeats, its
    /// first numRecur occurrences.
    /// </summary>
    private static List<Occurrence> ReadRecord(BinaryReader reader, bool simRecur, int numRecur)
    {
        int[] values = new int[FieldTypes.Length];
        string[] texts = new string[FieldTypes.Length];
        for (int field = 0; field < FieldTypes.Length; field++)
        {
            int type = reader.ReadInt32();
            if (type != FieldTypes[field])
            {
                throw new InvalidDataException("field " + (field + 1) + " has type " + type + " where " + FieldTypes[field] + " belongs");
            }
            if (type == 5)
            {
                reader.ReadInt32();
                texts[field] = ReadText(reader);
            }
            else if (type != 8)
            {
                values[field] = reader.ReadInt32();
            }
        }
        Occurrence first = new Occurrence
        {
            Start = ToDate(values[3]),
            End = ToDate(values[4]),
            Description = texts[5],
            Note = texts[7],
            Untimed = values[8] != 0,
            Private = values[9] != 0,
            Category = values[10],
        };
        List<DateTime> exceptions = new List<DateTime>();
        for (int count = reader.ReadUInt16(); count > 0; count--)
        {
            exceptions.Add(ToDate(reader.ReadInt32()).Date);
        }
        int flag = reader.ReadUInt16();
        if (flag == 0)
        {
            return new List<Occurrence> { first };
        }
        if (flag == 0xFFFF)
        {
            reader.ReadUInt16();
            reader.ReadBytes(reader.ReadUInt16());
        }
        int brand = reader.ReadInt32();
        int interval = Math.Max(1, reader.ReadInt32());
        DateTime until = ToDate(reader.ReadInt32()).Date;
        reader.ReadInt32();
        int weekday = 0;
        int week = 0;
        int days = 0;
        switch (brand)
        {
            case 1:
            case 4:
                reader.ReadInt32();
                break;
            case 2:
                reader.ReadInt32();
                days = reader.ReadByte();
                break;
            case 3:
                weekday = reader.ReadInt32();
                week = reader.ReadInt32();
                break;
            case 5:
                reader.ReadInt32();
                reader.ReadInt32();
                break;
            default:
                throw new InvalidDataException("unknown repeat brand " + brand);
        }
        if (!simRecur)
        {
            return new List<Occurrence> { first };
        }
        List<Occurrence> result = new List<Occurrence>();
        foreach (DateTime start in RepeatDates(first.Start, until, brand, interval, days, weekday, week))
        {
            if (start.Date > until || result.Count >= numRecur)
            {
                break;
            }
            if (!exceptions.Contains(start.Date))
            {
                result.Add(first.At(start));
            }
        }
        return result;
    }

    /// <summary>
    /// The dates a repeating entry falls on from its start, in order, with the start's time of day.
    /// Weekly and monthly-by-day steps end at until themselves, since a step may yield no date.
    /// </summary>
    private static IEnumerable<DateTime> RepeatDates(DateTime start, DateTime until, int brand, int interval, int days, int weekday, int week)
    {
        C_DateFunctions dateFunctions = new C_DateFunctions();
        DateTime firstWeek = new C_DateWizard(start).FirstDateInWeek.Date;
        for (int step = 0; ; step++)
        {
            C_DateWizard wizard = new C_DateWizard(start);
            switch (brand)
            {
                case 1:
                    yield return start.AddDays(step * interval);
                    break;
                case 2:
                    DateTime day = start.AddDays(step);
                    if (day.Date > until)
                    {
                        yield break;
                    }
                    int weeks = (new C_DateWizard(day).FirstDateInWeek.Date - firstWeek).Days / 7;
                    if (weeks % interval == 0 && (days >> (int)day.DayOfWeek & 1) != 0)
                    {
                        yield return day;
                    }
                    break;
                case 3:
                    wizard.AddMonths(step * interval);
                    if (wizard.BaseDate.Date > until)
                    {
                        yield break;
                    }
                    DateTime date = dateFunctions.NthDayInMonth(wizard.BaseMonthNumber, week == 4 ? 5 : week + 1, weekday, wizard.BaseYear);
                    if (date >= start.Date)
                    {
                        yield return date + start.TimeOfDay;
                    }
                    break;
                case 4:
                    wizard.AddMonths(step * interval);
                    yield return wizard.BaseDate;
                    break;
                default:
                    wizard.AddYears(step * interval);
                    yield return wizard.BaseDate;
                    break;
            }
        }
    }

    /// <summary>
    /// GMT to UK time: one hour later from 01:00 GMT on the last Sunday of March to 01:00 GMT on
    /// the last Sunday of October.
    /// </summary>
    private static DateTime ToUkTime(DateTime gmt)
    {
        C_DateFunctions dateFunctions = new C_DateFunctions();
        DateTime summer = dateFunctions.NthDayInMonth(3, 5, 0, gmt.Year).AddHours(1);
        DateTime winter = dateFunctions.NthDayInMonth(10, 5, 0, gmt.Year).AddHours(1);
        return gmt >= summer && gmt < winter ? gmt.AddHours(1) : gmt;
    }

    private static DateTime ToDate(int seconds)
    {
        return Epoch.AddSeconds(seconds);
    }

    private static string ReadText(BinaryReader reader)
    {
        int length = reader.ReadByte();
        if (length == 0xFF)
        {
            length = reader.ReadUInt16();
        }
        byte[] bytes = reader.ReadBytes(length);
        if (bytes.Length < length)
        {
            throw new EndOfStreamException();
        }
        return Windows1252.GetString(bytes);
    }

    /// <summary>
    /// Tells on the status line that the file is done, and shows its name.
    /// </summary>
    public static void FinishConversion()
    {
        Form1 form = MyProject.Forms.Form1;
        form.Label6.Text = Path.GetFileName(FilePath) + " done: " + entries + " entries, " + occurrences.Count + " occurrences read";
        form.Label10.Text = FileName;
    }

    /// <summary>
    /// Writes the CSV that Google Calendar imports into the output box, from the last run's
    /// occurrences with the current offset, date range, category and all-day choice.
    /// </summary>
    public static void ShowResults()
    {
        C_DateFunctions dateFunctions = new C_DateFunctions();
        bool allDayEvents = AllDayEvents;
        StringBuilder csv = new StringBuilder("Subject,Start Date,Start Time,End Date,End Time,All Day Event,Description,Private");
        foreach (Occurrence o in occurrences.Select(o => o.Untimed ? o : o.At(o.Start.AddHours(GmtAdjust))).OrderBy(o => o.Start))
        {
            if (DateFilter && !dateFunctions.InDateRange(FirstDate.ToShortDateString(), LastDate.ToShortDateString(), o.Start.ToShortDateString()))
            {
                continue;
            }
            if (CategoryFilter != 0 && o.Category != CategoryFilter)
            {
                continue;
            }
            bool allDay = o.Untimed && allDayEvents;
            csv.Append('\n').Append(string.Join(",",
                CsvField(o.Description),
                o.Start.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture),
                allDay ? "" : o.Start.ToString("hh:mm tt", CultureInfo.InvariantCulture),
                (allDay ? o.Start : o.End).ToString("MM/dd/yyyy", CultureInfo.InvariantCulture),
                allDay ? "" : o.End.ToString("hh:mm tt", CultureInfo.InvariantCulture),
                allDay ? "True" : "False",
                CsvField(o.Note),
                o.Private ? "True" : "False"));
        }
        MyProject.Forms.Form1.RichTextBox1.Text = csv.ToString();
    }

    private static string CsvField(string text)
    {
        return text.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0 ? text : "\"" + text.Replace("\"", "\"\"") + "\"";
    }

    /// <summary>
    /// Writes info to the licence file: 1 when written, 0 when not.
    /// </summary>
    public static int CreateLicence(string info)
    {
        try
        {
            File.WriteAllText(LicenceFile, info + Environment.NewLine);
            return 1;
        }
        catch (Exception)
        {
            return 0;
        }
    }

    /// <summary>
    /// True only when the licence file holds, after its first line, a code the activation check
    /// accepts for it.
    /// </summary>
    public static bool IsRegistered()
    {
        try
        {
            string[] lines = File.ReadAllLines(LicenceFile);
            return lines.Skip(1).Any(code => ActivationCheck.Accepts(lines[0], code));
        }
        catch (Exception)
        {
            return false;
        }
    }
}
