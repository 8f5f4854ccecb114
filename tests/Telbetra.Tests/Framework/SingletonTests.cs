/*
 * Checks that Singleton and both SingletonBase forms hand out the same instance for one type, and
 * that its Create event fires once for each instance. It also checks that DestroyInstance clears
 * the instance, so the next access builds a new one.
 */
using System;
using Telbetra.Framework;
using Xunit;

namespace Telbetra.Tests.Framework
{
    /// <summary>
    /// Singleton, SingletonBase and SingletonBase with Lazy name one instance per type.
    /// </summary>
    public class SingletonTests
    {
        private sealed class Settings : Singleton<Settings>
        {
            public static int s_Created;

            private Settings()
            {
                // The handler is attached in the constructor, and s_Created is static, so the
                // count grows with every instance created: 1 after the first access, 2 after the
                // rebuild.
                Create += delegate { s_Created++; };
            }
        }

        [Fact]
        public void AllThreeNamesShareOneInstanceAndCreateIsRaisedOnce()
        {
            Settings first = Singleton<Settings>.Instance;

            Assert.Same(first, SingletonBase<Settings>.Instance);
            Assert.Same(first, SingletonBase<Settings, Lazy<Settings>>.Instance);
            Assert.Equal(1, Settings.s_Created);

            Singleton<Settings>.DestroyInstance();
            Assert.False(SingletonBase<Settings, Lazy<Settings>>.HasInstance);
            Assert.NotSame(first, Settings.Instance);
            Assert.Equal(2, Settings.s_Created);
        }
    }
}
