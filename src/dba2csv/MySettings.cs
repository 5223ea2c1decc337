using System.Configuration;

namespace dba2csv;

/// <summary>
/// The program's user settings: the all-day flag that Form1 reads and Globals.AllDayEvents stores.
/// </summary>
internal sealed class MySettings : ApplicationSettingsBase
{
    public static MySettings Default { get; } = (MySettings)Synchronized(new MySettings());

    [UserScopedSetting]
    [DefaultSettingValue("False")]
    public bool AllDayEvents
    {
        get { return (bool)this[nameof(AllDayEvents)]; }
        set { this[nameof(AllDayEvents)] = value; }
    }
}
