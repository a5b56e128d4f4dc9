/*
 * An abstract multi-port node that adds a free-text Description, which starts empty.
 */
using System;
using Northwoods.Go;
using Northwoods.Go.Layout;
using System.Windows.Forms;

namespace Torlelio.Seldatix.GoDiagram {
    /// <summary>
    /// Represents a Seldatix node
    /// </summary>
    [Serializable]
    public abstract class SeldatixGoNode: MultiPortNode
    {
        protected string description = string.Empty;
        public SeldatixGoNode():base() {
            description = "";
        }
        public string Description {
            get { return description; }
            set { description = value; }
        }
    }
}
