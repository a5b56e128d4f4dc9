#define DEBUG
using System;
using c1lib = C1.Win.C1FlexGrid;
using C1.Win.C1FlexGrid;
using System.Windows.Forms;
using Localizer;
using Torlelio.Seldatix.GarlaTro;
using dbWrapper;

namespace Torlelio.Seldatix.Forms {
    public partial class MultiflexSystemPropertiesForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Handles the save button by writing the current system configuration to an XML file for
        /// reloading later.
        /// </summary>
        private void buttonSaveConfiguration_Click(object sender, System.EventArgs e) {
            SaveConfigurationToXML();
        }
    }
}
