/*
 * Builds Live View diagrams in code the way the designer's palette does. It checks that a saved
 * .txv file loads back with the same nodes, bindings, bounds and link. It also checks that a
 * LiveViewForm driven by a logged-on controller on the Multiflex simulator updates its labels and
 * node state as values change. The last test checks that closing the MDI main window, whether or
 * not the Live View was closed first, leaves the controller disconnected and shows one box.
 * Saving, loading and form work run inside Modal.Run so that any message box is collected.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using MultiflexSimulator;
using Northwoods.Go;
using Seldatix.TestSupport;
using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Forms;
using Torlelio.Seldatix.GoDiagram;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>
	/// The Live View designer's diagrams (007 GoDiagram/**) on the Northwoods.Go stand-in.
	/// </summary>
	public class LiveViewTests
	{
		private static Bitmap Picture(Color color)
		{
			// A plain picture in one colour, used for a node's active and inactive images.
			Bitmap bitmap = new Bitmap(60, 40);
			using (Graphics g = Graphics.FromImage(bitmap)) g.Clear(color);
			return bitmap;
		}

		/// <summary>A node as the designer's palette holds it: its pictures and one port.</summary>
		private static SeldatixIONode PaletteNode(SeldatixIONode node, Color color, float portX, int spot)
		{
			node.ActiveImage = Picture(color);
			node.InactiveImage = Picture(Color.Gray);
			node.AddPort(-1, new SizeF(portX, 20f), spot);
			return node;
		}

		private static GoPort FirstPort(GoNode node)
		{
			// Gives the first port, or null when the node has none.
			foreach (GoPort port in node.Ports) return port;
			return null;
		}

		private static List<T> All<T>(IEnumerable objects) where T : class
		{
			List<T> found = new List<T>();
			// Keeps only objects of type T, in the order the enumeration yields them.
			foreach (object o in objects)
				if (o is T) found.Add((T)o);
			return found;
		}

		[Fact]
		public void SavedViewLoadsBackWithItsNodesLinksAndBindings()
		{
			AquaDoc doc = new AquaDoc(false);
			SeldatixIONode sensor = PaletteNode(new SeldatixSensorNode(), Color.SteelBlue, 54f, GoObject.MiddleRight);
			doc.Add(sensor);
			sensor.IOBinding = "A";
			sensor.Position = new PointF(40f, 60f);
			SeldatixIONode relay = PaletteNode(new SeldatixRelayNode(), Color.Orange, 6f, GoObject.MiddleLeft);
			doc.Add(relay);
			relay.IOBinding = "3";
			relay.Position = new PointF(300f, 200f);
			IODataLabel label = new IODataLabel();
			doc.Add(label);
			label.IOBinding = "C2";
			label.Position = new PointF(40f, 200f);
			AquaLink pipe = new AquaLink();
			pipe.FromPort = FirstPort(sensor);
			pipe.ToPort = FirstPort(relay);
			// The link goes in LinksLayer, which is where the check after loading looks for it.
			doc.LinksLayer.Add(pipe);

			string path = Path.Combine(Path.GetTempPath(), "seldatix-liveview-test.txv");
			AquaDoc loaded = null;
			List<string> boxes = Modal.Run(delegate
			{
				new SeldatixGoDiagramManager().SaveDocument(doc, path);
				loaded = SeldatixGoDiagramManager.LoadDocument(path, false);
			});
			// The file is deleted before the checks run, so a failing check leaves no file behind.
			File.Delete(path);
			Assert.Empty(boxes);
			// a folder that cannot be written, even by root: the save stops after the message
			Modal.Run(delegate { Assert.False(new SeldatixGoDiagramManager().SaveDocument(doc, "/sys/seldatix-liveview-test.txv")); });

			SeldatixSensorNode sensor2 = Assert.Single(All<SeldatixSensorNode>(loaded));
			SeldatixRelayNode relay2 = Assert.Single(All<SeldatixRelayNode>(loaded));
			IODataLabel label2 = Assert.Single(All<IODataLabel>(loaded));
			Assert.Equal("A", sensor2.IOBinding);
			Assert.Equal("3", relay2.IOBinding);
			Assert.Equal("C2", label2.IOBinding);
			// Bounds are compared whole, so both position and size must survive the round trip.
			Assert.Equal(sensor.Bounds, sensor2.Bounds);
			Assert.Equal(relay.Bounds, relay2.Bounds);

			GoLink pipe2 = Assert.Single(All<GoLink>(loaded.LinksLayer));
			// Assert.Same checks that the loaded link is attached to the loaded nodes' own ports.
			Assert.Same(FirstPort(sensor2), pipe2.FromPort);
			Assert.Same(FirstPort(relay2), pipe2.ToPort);
			Assert.Equal(pipe.CopyPointsArray(), pipe2.CopyPointsArray());
		}

		[Fact]
		public void LiveView_ShowsTheControllersValuesAsTheyChange()
		{
			Simulator simulator = new Simulator("secret");
			simulator.Start(0, 0);
			MultiflexM10Controller controller = Simulators.LoggedOnController(simulator, "secret");

			AquaDoc design = new AquaDoc(false);
			SeldatixIONode sensor = PaletteNode(new SeldatixSensorNode(), Color.SteelBlue, 54f, GoObject.MiddleRight);
			design.Add(sensor);
			sensor.IOBinding = "A";
			IODataLabel label = new IODataLabel();
			design.Add(label);
			label.IOBinding = "A";
			label.Position = new PointF(0f, 100f);
			IODataLabel contact = new IODataLabel();
			design.Add(contact);
			contact.IOBinding = "P";
			string path = Path.Combine(Path.GetTempPath(), "seldatix-liveview-live-test.txv");

			LiveViewForm form = new LiveViewForm("");
			AquaDoc live = null;
			List<string> boxes = Modal.Run(delegate
			{
				new SeldatixGoDiagramManager().SaveDocument(design, path);
				// The full download runs before Start, so the form has configured inputs to show.
				controller.DownloadFullConfiguration();
				form.Start(controller, path);
				form.Show();
				// The live document is the one the form's AquaView holds, which Start loaded from
				// the file, and not the design object.
				foreach (Control c in form.Controls)
					if (c is AquaView) live = (AquaDoc)((AquaView)c).Document;

				simulator.State.Change(delegate(ControllerState s) { s.Input('A').Level = 6.1; });
				controller.AutomaticUpdateInterval = 0.2f;
				controller.StartAutomaticUpdate();
				// All returns labels in document order, so [0] is the label bound to A and [1] is
				// the one bound to P. The wait ends once A shows the new reading and P shows a
				// time in minutes.
				Assert.True(Wait.Until(delegate { return All<IODataLabel>(live)[0].Text.Contains("6.10 pH") && All<IODataLabel>(live)[1].Text.Contains("min"); }, 10000));
				controller.StopAutomaticUpdate();
			});
			// Cleanup runs after Modal.Run returns and before the checks, so the link and file are
			// gone even when a check fails.
			controller.Disconnect();
			simulator.Stop();
			form.Dispose();
			File.Delete(path);
			Assert.Empty(boxes);

			Assert.StartsWith("pH Tower (", All<IODataLabel>(live)[0].Text);
			Assert.Contains("\n480.0min\r", All<IODataLabel>(live)[1].Text);	// as the contact dialog: 480 min
			SeldatixSensorNode node = Assert.Single(All<SeldatixSensorNode>(live));
			// The sensor node is Active, and its label is hidden.
			Assert.Equal(IO.IOState.Active, node.IOState);
			Assert.False(node.Label.Visible);
		}

		[Theory]
		[InlineData(true)]
		[InlineData(false)]
		public void LiveView_ClosesWithTheMainWindow_AfterOrWithoutDisconnect(bool disconnectFirst)
		{
			Simulator simulator = new Simulator("secret");
			simulator.Start(0, 0);
			MultiflexM10Controller controller = Simulators.LoggedOnController(simulator, "secret");
			string path = Path.Combine(Path.GetTempPath(), "seldatix-liveview-close-test.txv");
			Form main = new Form();
			// The main window is an MDI container and the form its child, so closing the main
			// window also closes the form.
			main.IsMdiContainer = true;
			LiveViewForm form = new LiveViewForm("");
			form.MdiParent = main;
			bool hidden = false;
			List<string> boxes = Modal.Run(delegate
			{
				new SeldatixGoDiagramManager().SaveDocument(new AquaDoc(false), path);
				main.Show();
				form.Start(controller, path);
				form.Show();
				if (disconnectFirst)
				{
					form.Close();	// the toolbar's Disconnect
					// Records that Close only hid the form and left it undisposed.
					hidden = !form.Visible && !form.IsDisposed;
				}
				main.Close();	// File > Exit
			});
			simulator.Stop();
			File.Delete(path);

			// The form is hidden and not disposed only when it was closed first.
			Assert.Equal(disconnectFirst, hidden);
			Assert.False(controller.Connected);
			Assert.True(main.IsDisposed);
			// In either case exactly one box is shown, and it begins "Controller Disconnect".
			Assert.StartsWith("Controller Disconnect", Assert.Single(boxes));
		}
	}
}
