// Stand-in for the program's hidden string table: its strings are not part of this source.
// Each id answers with a neutral token naming it, such as "[-376802312]", except three ids
// whose value must have a fixed form for Form1's own lines to run.
namespace dba2csv;

internal static class StringTable
{
    public static string Get(int id)
    {
        switch (id)
        {
            case -376802356: // the culture the conversion runs under: the invariant culture
            case -376803749: // the save dialog's filter: none
                return "";
            case -376801870: // the name Form1 reads the all-day setting by
                return nameof(MySettings.AllDayEvents);
            default:
                return "[" + id + "]";
        }
    }
}
