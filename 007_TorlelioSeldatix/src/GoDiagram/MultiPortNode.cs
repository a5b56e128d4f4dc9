/*
 * Makes an iconic node whose ports are added one at a time with their own ids and positions,
 * instead of the single default port. CreatePort returns null while the node is initializing, so
 * the base setup creates no port, and AddPort then places each port relative to the icon's
 * top-left corner. When the icon is resized, OnChildBoundsChanged moves every other child
 * proportionally, so the ports keep their relative places on the icon.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Northwoods.Go;
using Northwoods.Go.Layout;
using Torlelio.Seldatix.Forms;
using System.Data.SqlClient;
using static Torlelio.Seldatix.Controller.IO;

namespace Torlelio.Seldatix.GoDiagram
{
    [Serializable]
    public class MultiPortNode : GoIconicNode {
        public MultiPortNode() {
            this.DraggableLabel = false;
        }
        
        override protected GoPort CreatePort() {
            if (Initializing) return null;
            return new MultiPortNodePort();
        }

        /// <summary>
        /// The port's position is the icon's top-left corner plus iconoffset. The id is stored in
        /// UserFlags, and linkspot is used for both link ends. The method returns null and adds
        /// nothing while the node is initializing.
        /// </summary>
        public GoPort AddPort(int id, SizeF iconoffset, int linkspot) {
            GoPort newPort = CreatePort();
            if (newPort != null) {
            newPort.UserFlags = id;
            PointF nodeLocation = this.SelectionObject.Position;                                                         
            newPort.Center = new System.Drawing.PointF(nodeLocation.X + iconoffset.Width,
                                                       nodeLocation.Y + iconoffset.Height);
            newPort.FromSpot = linkspot;
            newPort.ToSpot = linkspot;
            this.Add(newPort);
            }
            return newPort;
        }

        protected override void OnChildBoundsChanged(GoObject child, RectangleF old) {
            if (!(child == null)) {
                // Only a real resize of the icon is handled. The zero-size check prevents dividing
                // by zero.
                if ((child == this.Icon) && (old.Width > 0f) && (old.Height > 0f)) {
                    RectangleF iconOld = this.Icon.Bounds;
                    // iconOld actually holds the icon's new bounds. For example, growing from
                    // (0,0,100,50) to (0,0,200,100) gives scale 2 both ways. A port at (40,20)
                    // size 8x8 then moves to (80,40) and stays 8x8, or becomes 16x16 if it
                    // AutoRescales.
                    float scaleWidth = iconOld.Width / old.Width;
                    float scaleHeight = iconOld.Height / old.Height;
                    GoGroupEnumerator ge = this.GetEnumerator();
                    while (ge.MoveNext()) {
                        GoObject node = ge.Current;
                        if (node != this.Icon) {
                            RectangleF nodeOld = node.Bounds;
                            float x = iconOld.X + (nodeOld.X - old.X) * scaleWidth;
                            float y = iconOld.Y + (nodeOld.Y - old.Y) * scaleHeight;
                            float w = nodeOld.Width;
                            float h = nodeOld.Height;
                            if (node.AutoRescales) {
                                w *= scaleWidth;
                                h *= scaleHeight;
                            }
                            node.Bounds = new RectangleF(x, y, w, h);
                        }
                    }
                }
            }
            base.OnChildBoundsChanged(child, old);
        }
    }
}
