/*
 * GoDiagram document that keeps a controller list and a separate layer for links, and toggles
 * SeldatixIONode labels: setting IsLive to true hides them, and false shows them.
 */
using System;
using System.Collections;
using Northwoods.Go;
using System.Drawing.Drawing2D;
using dbWrapper;

namespace Torlelio.Seldatix.GoDiagram
{
    [Serializable()]
    public class AquaDoc : GoDocument
    {
        static private readonly string APP_DATA =
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\seldatix\";
        static private readonly string IMAGES_DIR = APP_DATA + @"Seldatix Icons\";
        static private readonly string CONTROLLER_IMG = IMAGES_DIR + @"Manager\0002.bmp";
        /// <summary>
        /// Shared by all documents; GetNewDocNumber increments it first, so the first call returns
        /// 1, and the call that reaches Int32.MaxValue returns 0.
        /// </summary>
        static private int m_newDocCount = 0;

        private bool isLive;
        private ArrayList controllers;

        protected GoLayer linksLayer;	// contains only links

        /// <summary>
        /// Sets none of the fields, so Controllers is null and no links layer or undo manager is
        /// created.
        /// </summary>
        public AquaDoc()
            : base()
        {
        }

        public AquaDoc(bool isLive)
            : base()
        {
            this.isLive = isLive;
            controllers = new ArrayList();
            MaintainsPartID = true;
            this.UndoManager = new GoUndoManager();
            // The links layer is created before the default layer, so links are drawn beneath the
            // nodes in it.
            this.linksLayer = this.Layers.CreateNewLayerBefore(this.Layers.Default);
            LinksLayer = this.linksLayer;

            // Clears the history so the setup steps above cannot be undone.
            this.UndoManager.Clear();
        }

        public bool IsLive
        {
            get { return isLive; }
            set
            {
                isLive = value;if (isLive)
                    ShowNodeLabels(false);
                else
                    ShowNodeLabels(true);
            }
        }

        public ArrayList Controllers
        {
            get { return controllers; }
        }

        public int GetNewDocNumber()
        {
            return (++m_newDocCount) % Int32.MaxValue;
        }

        /// <summary>
        /// The argument is assigned straight to Visible, so true makes the labels visible.
        /// </summary>
        public void ShowNodeLabels(bool hideLabel)
        {
            GoObject go;

            foreach (GoObject obj in this)
            {
                go = obj;
                if (go is SeldatixIONode)
                {
                    SeldatixIONode seldatixIONode = (SeldatixIONode)go;

                    seldatixIONode.Label.Visible = hideLabel;
                }
            }
        }
    }
}
