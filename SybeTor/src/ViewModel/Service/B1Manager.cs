using OpenVocManager;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Threading.Tasks;
using SybeTor.Data;
using SybeTor.Properties;

namespace SybeTor.ViewModel.Service
{
    /// <summary>
    /// Calls the services at the addresses in Settings and hands each result to a callback of
    /// (data, success, error). The callback runs on the thread the call resumes on.
    /// </summary>
    public class B1Manager
    {
        public Task GetServersAsync(Action<ObservableCollection<Country>, bool, Exception> callback)
        {
            return Call(() => FetchServersService.FetchServers(Settings.ServersUrl), callback);
        }

        public Task GetAccountAsync(string macAddress, Action<Account, bool, Exception> callback)
        {
            return Call(async () =>
            {
                try
                {
                    return await FetchAccountDetails.fetchAccount(Settings.AccountUrl + Uri.EscapeDataString(macAddress));
                }
                catch (Exception)
                {
                    // The caller shows its network message for an account whose Answer is Null.
                    return new Account { Answer = Account.AccountLastAnswer.Null };
                }
            }, callback);
        }

        public Task GetCurrentIpInfoAsync(Action<Dictionary<string, string>, bool, Exception> callback)
        {
            return Call(async () =>
            {
                Dictionary<string, string> dictionary = await FetchIpAddress.fetchIpAndCountry(Settings.IpUrl);
                // A reply without "ip - country" gives an empty dictionary: that is a failure.
                if (dictionary.Count == 0)
                {
                    throw new FormatException("Unable to get your IP address. Please check your network connection and try again.");
                }
                return dictionary;
            }, callback);
        }

        public Task<string> CheckAppUpdateAsync()
        {
            return UpdateUtils.CheckAppUpdate();
        }

        /// <summary>
        /// Kills the file-sharing programs, as the Windows Forms client's TorrentCheck does.
        /// </summary>
        public static async Task CloseP2PAsync()
        {
            await Task.Run(() =>
            {
                foreach (string name in new[] { "BitTorrent", "emule", "utorrent" })
                {
                    foreach (Process process in Process.GetProcessesByName(name))
                    {
                        try
                        {
                            process.Kill();
                            process.WaitForExit();
                        }
                        catch (Exception)
                        {
                            // One that cannot be killed is tried again on the next tick.
                        }
                    }
                }
            });
        }

        private static async Task Call<T>(Func<Task<T>> fetch, Action<T, bool, Exception> callback)
        {
            T data = default(T);
            Exception error = null;
            try
            {
                data = await fetch();
            }
            catch (Exception ex)
            {
                error = ex;
            }
            callback(data, error == null, error);
        }
    }
}
