#region Using directives

using System;
using Torlelio.Seldatix.Controller.Communication;

#endregion

namespace Torlelio.Seldatix.Controller
{
    /// <summary>
    /// Provides a generic interface for all controllers to be derived from
    /// </summary>
    public interface IController
    {
        /// <summary>
        /// This method downloads the full configuration from the controller into
        /// the PC.
        /// </summary>
        void DownloadFullConfiguration();

        /// <summary>
        /// This property returns the serial number
        /// </summary>
        string SerialNumber
        {
            // Values are read from the controller, so they are meaningful only after
            // DownloadFullConfiguration.
            get;
        }

        /// <summary>
        /// This property returns the firmware version
        /// </summary>
        string FirmwareVersion
        {
            get;
        }

        /// <summary>
        /// This property returns whether or not ethernet is enabled
        /// </summary>
        bool EthernetEnabled
        {
            get;
        }

        /// <summary>
        /// This property returns whether or not feed verify is enabled
        /// </summary>
        bool FeedVerifyEnabled
        {
            get;
        }

        /// <summary>
        /// This property returns the AC current of the controller
        /// </summary>
        float ACCurrent
        {
            get;
        }

        /// <summary>
        /// Connect then Logon must both succeed before the configuration is downloaded or
        /// properties are read.
        /// </summary>
        bool Connect();
        bool Logon(string password);
        /// <summary>
        /// The name is looked up by input location, so each controller maps its own locations to
        /// names.
        /// </summary>
        String GetInputName(Input.InputLocation location);
    }
}
