// Stand-in for Silverlight's Dispatcher.BeginInvoke(Action), which takes a lambda or an anonymous method as it is.
using System.Windows.Threading;

namespace System.Windows
{
    public static class DispatcherExtensions
    {
        public static DispatcherOperation BeginInvoke(this Dispatcher dispatcher, Action action)
        {
            return dispatcher.BeginInvoke((Delegate)action);
        }
    }
}
