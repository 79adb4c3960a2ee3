using System.Windows;

namespace MLRuntime
{
    /// <summary>
    /// Holds only static members; the private constructor prevents instances.
    /// </summary>
    public sealed class MLRuntime
    {
        private MLRuntime()
        {
        }

        public delegate void LanguageChangedDelegate();
        public static event LanguageChangedDelegate LanguageChanged;

        /// <summary>
        /// Subscribers stay referenced by this static event until they unsubscribe. With none, the
        /// call does nothing.
        /// </summary>
        public static void BroadcastLanguageChanged()
        {
            LanguageChanged?.Invoke();
        }

    }
}
