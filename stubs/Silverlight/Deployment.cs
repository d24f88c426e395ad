// Stand-in for Silverlight's System.Windows.Deployment: Deployment.Current.Dispatcher, the dispatcher of the UI thread.
using System.Windows.Threading;

namespace System.Windows
{
    public sealed class Deployment
    {
        static readonly Deployment current = new Deployment();

        public static Deployment Current
        {
            get { return current; }
        }

        /// <summary>
        /// The application's dispatcher, so work queued from any thread runs on the UI thread.
        /// </summary>
        public Dispatcher Dispatcher
        {
            get { return Application.Current.Dispatcher; }
        }
    }
}
