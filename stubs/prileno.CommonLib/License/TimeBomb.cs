// Stand-in for the maker's shared library prileno.CommonLib (licence time bomb); written from the callers in this program.
using System;

namespace prileno.CommonLib.License
{
    /// <summary>
    /// Trial data kept inside a licence text: the install date and the last logon, both stored as
    /// ticks in the licence's TimeBomb element.
    /// </summary>
    public class TimeBomb
    {
        internal TimeBomb(DateTime installDate, DateTime lastLogonDate)
        {
            InstallDate = installDate;
            LastLogonDate = lastLogonDate;
        }

        public DateTime InstallDate { get; private set; }

        public DateTime LastLogonDate { get; private set; }

        public void SetLastLogonDate(long ticks)
        {
            LastLogonDate = new DateTime(ticks);
        }
    }
}
