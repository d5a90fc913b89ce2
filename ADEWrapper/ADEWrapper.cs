using System;
using System.Linq;

namespace ADEWrapper
{
    public partial class ADEWrapper : IDisposable
    {
        #region protected data
        internal bool _isConnected;
        #endregion

        #region constructor
        public ADEWrapper()
        {
            // Initialize variables
            _isConnected = false;
        }

        #region IDisposable Members
        protected virtual void Dispose( bool disposing )
        {
            if( disposing )
            {
                // Cleanup unmanaged
                CloseDB();
            }
        }

        public void Dispose()
        {
            // Call our virtual method here, 
            // pass in true because user is manually cleaning up - not the
            // Garbage Collector.
            Dispose( true );
            // Take yourself off the Finalization queue 
            // to prevent finalization code for this object
            // from executing a second time.
            GC.SuppressFinalize( this );
        }
        #endregion
        #endregion
    }
}
