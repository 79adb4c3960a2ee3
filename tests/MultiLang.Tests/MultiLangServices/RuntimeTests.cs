/*
 * Checks that MLRuntime.BroadcastLanguageChanged does nothing with no subscribers and calls a
 * handler only while it is subscribed.
 */
using Xunit;

namespace MultiLang.Tests.MultiLangServices
{
    public class RuntimeTests
    {
        [Fact]
        public void BroadcastingALanguageChangeReachesEachSubscriber()
        {
            int calls = 0;
            global::MLRuntime.MLRuntime.LanguageChangedDelegate handler = () => calls++;
            global::MLRuntime.MLRuntime.BroadcastLanguageChanged();   // none subscribed: nothing happens
            global::MLRuntime.MLRuntime.LanguageChanged += handler;
            global::MLRuntime.MLRuntime.BroadcastLanguageChanged();
            global::MLRuntime.MLRuntime.LanguageChanged -= handler;
            global::MLRuntime.MLRuntime.BroadcastLanguageChanged();

            // Only the middle broadcast runs the handler, so the count is 1.
            Assert.Equal(1, calls);
        }
    }
}
