namespace MLRuntime
{
    /// <summary>
    /// Multi-Language runtime: tells every open form that the user interface language has changed, so
    /// each one can set its texts again (ml_UpdateControls).
    /// </summary>
    public sealed class MLRuntime
    {
        private MLRuntime()
        {
        }

        public delegate void LanguageChangedDelegate();
        public static event LanguageChangedDelegate LanguageChanged;

        public static void BroadcastLanguageChanged()
        {
            LanguageChanged?.Invoke();
        }
    }
}
