using System.Threading.Tasks;

namespace MultiLangBase
{
    /// <summary>
    /// Short pauses that let the UI thread do other work between steps of a long job (for example
    /// while the projects of a large solution are loaded one by one).
    /// </summary>
    public static class TimeSliceService
    {
        public static Task ShortWait_Async()
        {
            return Task.Delay(10);
        }

        public static Task MediumWait_Async()
        {
            return Task.Delay(50);
        }
    }
}
