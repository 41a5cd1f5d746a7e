namespace WhitelistCloudService
{
    /// <summary>The program's accessor of its hidden strings: it returns the text it is given.</summary>
    internal static class StringLookup
    {
        internal static string ln(string text, int index)
        {
            return text;
        }
    }
}
