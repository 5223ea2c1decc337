// Stand-in for the maker's activation check, which cannot be had here: it refuses every code.
namespace dba2csv;

internal static class ActivationCheck
{
    /// <summary>
    /// Whether code activates the licence whose text is licence. This stand-in accepts none.
    /// </summary>
    public static bool Accepts(string licence, string code)
    {
        return false;
    }
}
