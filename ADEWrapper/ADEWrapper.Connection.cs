/*
 * Keeps the attached CAD host and a connected flag; commands and selections go to the host only
 * while connected, and disconnecting just drops the reference.
 */
using System.Collections;

namespace ADEWrapper
{
    // the connection to the CAD host program
    public partial class ADEWrapper
    {
        internal CADHost.Host _host;

        public bool ADEConnect()
        {
            _host = CADHost.Host.Attach();
            // A failed attach, which returns null, leaves the wrapper disconnected.
            _isConnected = _host != null;
            return _isConnected;
        }

        public void ADEDisconnect()
        {
            _host = null;
            _isConnected = false;
        }

        public void CloseDB()
        {
            ADEDisconnect();
        }

        public void SendCommandString(string command)
        {
            // Calls made while disconnected are ignored without an error.
            if (_isConnected)
                _host.RunCommand(command);
        }

        public void ShowIDsInARCHline(ArrayList ids, bool zoom)
        {
            if (_isConnected)
                _host.Show(ids, zoom);
        }
    }
}
