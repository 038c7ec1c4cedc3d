/*
 * On startup, runs UtilsHelper.UninstallOldApp on a pool thread after a 100 ms pause, so the UI
 * thread is not blocked by it.
 */
using OpenVocUtils;
using System;
using System.Threading.Tasks;
using System.Windows;
using SybeTor.ViewModel;

namespace SybeTor
{
    public partial class App : Application
    {
        private async void Application_Startup(object sender, StartupEventArgs e)
        {
            await Task.Run(async () =>
            {
                await Task.Delay(100).ConfigureAwait(false);

                UtilsHelper.UninstallOldApp();
            });
        }
    }
}
