/*
 * Colours the country shapes of a world map. A shape whose name matches the VPN server's name,
 * with spaces and commas removed, turns green on connect and grey on disconnect. Hovering a shape
 * turns it orange, and leaving it turns it grey. Connection events come from the connection
 * manager singleton and are queued to the UI thread before any brush changes.
 */
using OpenVocManager;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

namespace SybeTor.UserControls
{
    /// <summary>
    /// Interaction logic for WorldMap.xaml
    /// </summary>
    public partial class WorldMap : UserControl
    {
        public WorldMap()
        {
            InitializeComponent();
            ConnectionManager.Instance.Connected += Instance_Connected;
            ConnectionManager.Instance.Disconnected += Instance_Disconnected;
            // Every child of MapGrid must be a Path, because the loop casts each child.
            foreach (Path path in MapGrid.Children)
            {
                path.MouseEnter += (s, e) => UpdateMapUI(path.Name, true);
                path.MouseLeave += (s, e) => UpdateMapUI(path.Name, false);
            }
        }

        private void Instance_Disconnected(object sender, EventArgs e)
        {
            // Queuing the brush change to the dispatcher makes it run on the UI thread, whatever
            // thread raised the event.
            this.Dispatcher.InvokeAsync(() =>
            {
                if (ConnectionManager.Instance.VpnServer != null)
                {
                    // Element names drop spaces and commas, so a server named "New York, US" maps
                    // to the shape NewYorkUS.
                    var path = (Path)FindName(ConnectionManager.Instance.VpnServer.Name.Replace(" ", "").Replace(",", ""));
                    if (path != null)
                    {
                        path.Fill = new SolidColorBrush(Color.FromArgb(255, 135, 135, 135));

                    }
                }
            });
        }

        private void Instance_Connected(object sender, EventArgs e)
        {
            this.Dispatcher.InvokeAsync(() =>
            {
                var path = (Path)FindName(ConnectionManager.Instance.VpnServer.Name.Replace(" ", "").Replace(",", ""));
                if (path != null)
                {
                    path.Fill = new SolidColorBrush(Color.FromArgb(255, 0, 160, 44));
                }
            });
        }

        public void UpdateMapUI(string countryName, bool mouseEnter)
        {
            // While connected, the server's shape keeps its green fill. Hover is ignored for every
            // shape if no server is set.
            if (ConnectionManager.Instance.State == OpenVocManager.State.VPNConnectionState.Connected)
            {
                //green
                if (ConnectionManager.Instance.VpnServer == null ||
                    countryName == ConnectionManager.Instance.VpnServer.Name.Replace(" ", "").Replace(",", ""))
                {
                    return;
                }
            }

            var path = (Path)FindName(countryName);
            if (path != null)
            {
                if (mouseEnter)
                {
                    path.Fill = new SolidColorBrush(Colors.Orange);
                }
                else
                {
                    path.Fill = new SolidColorBrush(Color.FromArgb(255, 135, 135, 135));
                }
            }
        }
    }
}
