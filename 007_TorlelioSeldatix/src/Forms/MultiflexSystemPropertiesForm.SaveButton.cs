/*
 * Handles the save button's click on this form by calling SaveConfigurationToXML, ignoring the
 * sender and event arguments.
 */
#define DEBUG
using System;
using System.Windows.Forms;
using dbWrapper;

namespace Torlelio.Seldatix.Forms {
    public partial class MultiflexSystemPropertiesForm : System.Windows.Forms.Form
    {
        private void buttonSaveConfiguration_Click(object sender, System.EventArgs e) {
            SaveConfigurationToXML();
        }
    }
}
