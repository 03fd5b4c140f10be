namespace DevComponents.WPF.Controls
{
    using System;
    using System.Windows.Threading;

    public static class DispatcherExtensions
    {
        /// <summary>
        /// Runs method with args once on the dispatcher's thread after delay has passed.
        /// </summary>
        public static void SchedualInvoke(this Dispatcher dispatcher, TimeSpan delay, Delegate method, params object[] args)
        {
            DispatcherTimer timer = new DispatcherTimer(DispatcherPriority.Normal, dispatcher)
            {
                Interval = delay
            };
            timer.Tick += (s, e) =>
            {
                timer.Stop();
                dispatcher.Invoke(method, args);
            };
            timer.Start();
        }
    }
}
