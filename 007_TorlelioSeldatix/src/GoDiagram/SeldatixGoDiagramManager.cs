/*
 * Converts diagrams between GoDiagram documents and a typed DataSet stored as XML. LoadDocument
 * reads the XML and walks every table. For each label, annotation or device row it finds the
 * matching Node row by PartID and builds the shape from it. Only after all shapes exist does it
 * add links, whose ends are found by FindPart among the ports already placed. SaveDocument does
 * the reverse: a Node row and a per-type row for each object, then ports and images, then links
 * with their ordered points. SavePalette writes palette devices, without positions or diagram part
 * IDs, to a .txp file under the application folder.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

using Northwoods.Go;

using Torlelio.Seldatix.Forms;
using Torlelio.Seldatix.GoDiagram.LiveView;

namespace Torlelio.Seldatix.GoDiagram
{
	/// <summary>
	/// Summary description for SeldatixGoDiagramManager.
	/// </summary>
	public class SeldatixGoDiagramManager
	{
		/// <summary>
		/// Holds the Torlelio\Seldatix folder under the machine-wide application data path, as set
		/// by the constructor.
		/// </summary>
		private string seldatixComponentsFolder;

		public SeldatixGoDiagramManager()
		{
			// The path is joined by plain string concatenation with a leading backslash, so it
			// always uses the Windows separator.
			seldatixComponentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\Seldatix";
		}

		/// <summary>
		/// Builds an AquaDoc from an XML file written by SaveDocument; isLive goes to the AquaDoc
		/// constructor and is later read back as doc.IsLive to lock nodes and hide port glyphs. Any
		/// exception is shown in a message box, and the document filled so far is still returned,
		/// so callers can receive a partial diagram.
		/// </summary>
		public static AquaDoc LoadDocument(string docPath, bool isLive)
		{
            ConvertToGreyscale dc = new ConvertToGreyscale();

			SeldatixLiveViewDocumentDataSet ds = new SeldatixLiveViewDocumentDataSet();	
			AquaDoc doc = new AquaDoc(isLive);
			
			// Declared outside the try so each holds the last value parsed when an exception
			// interrupts loading.
			int nodeID = -1;
			int partID = -1;
			
			try
			{
				ds.ReadXml(docPath);
				
				DataRow nodeRow;
				IODataLabel ioLabel;

				Annotation annotation;

				int colorID;
				DataRow colorRow;
				SolidBrush myBrush;

				GoRectangle rect;

				int textColorID;
				DataRow txColorRow;

				int fontID;
				DataRow fontRow;

				bool isBold;
				bool isItalic;
				bool isUnderline;
				FontStyle fs;
				Font f;

				SeldatixIONode node;

				DataTable nodeImageTable;
				ArrayList nodeImageRows;
				DataTable imageTable;
				ArrayList imageRowsList;

				byte[] imgArray;
				MemoryStream ms;
				Image img;

				DataTable portTable;
				ArrayList portRowsList;
				GoPort port;

				DataTable linkTable;
				DataTable linkPointTable;

				int fromPartID;
				int toPartID;
				AquaLink link;
				ArrayList linkPointRowsList;
                PointF[] linkPointArray = null;
				int linkPointCount;

				PointF tempPt;
					
				// Tables such as Node, Color, Font, Image and NodePort match no case and are only
				// read through lookups; shapes come from the per-type tables alone, in the order
				// the DataSet lists them.
				foreach(DataTable dt in ds.Tables)
				{
					foreach(DataRow dr in dt.Rows)
					{									
						switch(dt.TableName)
						{
							case "IODataLabelNode":
								
								// The per-type row carries only PartID; position and binding live
								// in the Node row with the same PartID.
								partID = int.Parse(dr["PartID"].ToString());

								nodeRow = null;
								
								// Linear search for the Node row; if none matches, nodeRow stays
								// null and the next field access throws, ending the whole load
								// through the outer catch.
								foreach(DataRow drNode in ds.Tables["Node"].Rows)
								{
									if(partID == int.Parse(drNode["PartID"].ToString()))
									{
										nodeRow = drNode;
										break;
									}
								}

								// Labels are placed fixed in size and text: movable, but not
								// resizable or editable.
								ioLabel = new IODataLabel();

								ioLabel.Shadowed = false;
								ioLabel.Movable = true;
								ioLabel.Resizable = false;
								ioLabel.Editable = false;
								ioLabel.Label.Editable = false;

								ioLabel.Label.Editable = false;
								
								ioLabel.Left = int.Parse(nodeRow["X"].ToString());
								ioLabel.Top = int.Parse(nodeRow["Y"].ToString());
                                
								ioLabel.IOBinding = nodeRow["IOBinding"].ToString();
								ioLabel.PartID = partID;

								doc.Add(ioLabel);

								break;

							case "AnnotationNode":
								
								partID = int.Parse(dr["PartID"].ToString());

								nodeRow = null;

								foreach(DataRow drNode in ds.Tables["Node"].Rows)
								{
									if(partID == int.Parse(drNode["PartID"].ToString()))
									{
										nodeRow = drNode;
										break;
									}
								}

								// Annotation style is spread over three lookup tables: Color twice
								// (background and text) and Font once, each joined by its ID
								// column.
								annotation = new Annotation(dr["Text"].ToString());

								annotation.Left = int.Parse(nodeRow["X"].ToString());
								annotation.Top = int.Parse(nodeRow["Y"].ToString());

								colorID = int.Parse(dr["BrushColorID"].ToString());

								colorRow = null;

								foreach(DataRow cRow in ds.Tables["Color"].Rows)
								{
									if(int.Parse(cRow["ColorID"].ToString()) == colorID)
									{
										colorRow = cRow;
										break;
									}
								}

								// Color.FromArgb with three arguments makes an opaque colour; each
								// component must be 0 to 255 or FromArgb throws an
								// ArgumentException.
								myBrush = new SolidBrush(Color.FromArgb(
									int.Parse(colorRow["Red"].ToString()),
									int.Parse(colorRow["Green"].ToString()),
									int.Parse(colorRow["Blue"].ToString())));

								// The background must be a GoRectangle; otherwise the as-cast
								// yields null and setting Brush throws.
								rect = annotation.Background as GoRectangle;
								rect.Brush = myBrush;

								textColorID = int.Parse(dr["TextColorID"].ToString());

								txColorRow = null;
								
								foreach(DataRow cRow in ds.Tables["Color"].Rows)
								{
									if(int.Parse(cRow["ColorID"].ToString()) == textColorID)
									{
										txColorRow = cRow;
										break;
									}
								}

								annotation.Label.TextColor = Color.FromArgb(
									int.Parse(txColorRow["Red"].ToString()),
									int.Parse(txColorRow["Green"].ToString()),
									int.Parse(txColorRow["Blue"].ToString()));

								fontID = int.Parse(dr["FontID"].ToString());

								fontRow = null;

								foreach(DataRow fRow in ds.Tables["Font"].Rows)
								{
									if(fontID == int.Parse(fRow["FontID"].ToString()))
									{
										fontRow = fRow;
										break;
									}
								}
							
								// bool.Parse accepts only "True" or "False" (in any letter case),
								// matching how DataSet writes boolean columns.
								isBold = bool.Parse(fontRow["Bold"].ToString());
								isItalic = bool.Parse(fontRow["Italic"].ToString());
								isUnderline = bool.Parse(fontRow["Underline"].ToString());

								// A new FontStyle is Regular (zero), and each flag is OR-ed in;
								// for example, Bold and Underline true with Italic false give
								// FontStyle.Bold | FontStyle.Underline.
								fs = new FontStyle();

								if(isBold)
								{
									fs |= FontStyle.Bold;
								}

								if(isItalic)
								{
									fs |= FontStyle.Italic;
								}

								if(isUnderline)
								{
									fs |= FontStyle.Underline;
								}

								// Size is parsed as a whole number and passed as the point size,
								// the default unit of this Font constructor.
								f = new Font(fontRow["FamilyName"].ToString(),
									int.Parse(fontRow["Size"].ToString()),
									fs);

								annotation.Label.Font = f;

								annotation.Shadowed = false;
								annotation.Movable = true;
								annotation.Resizable = false;

								if(isLive)
								{
									annotation.Movable = true;
								}
								annotation.PartID = partID;

								doc.Add(annotation);

								break;
							// Every device table shares one loading path; the inner switch only
							// picks the concrete class to create.
							case "GeneralNode":
							case "SensorNode":
							case "MeterNode":
							case "ContactNode":
							case "Input420Node":
							case "RelayNode":
							case "Output420Node":
							case "ControllerNode":

								node = null;

								switch(dt.TableName)
								{
									case "GeneralNode":
										node = new SeldatixGeneralNode();
										break;
									case "SensorNode":
										node = new SeldatixSensorNode();
										break;
									case "MeterNode":
										node = new SeldatixMeterNode();
										break;
									case "ContactNode":
										node = new SeldatixContactNode();
										break;
									case "Input420Node":
										node = new Seldatix420InputNode();
										break;
									case "RelayNode":
										node = new SeldatixRelayNode();
										break;
									case "Output420Node":
										node = new Seldatix420OutputNode();
										break;
									case "ControllerNode":
										node = new ControllerNode();
										break;
								}
								
								partID = int.Parse(dr["PartID"].ToString());

								nodeRow = null;

								foreach(DataRow drNode in ds.Tables["Node"].Rows)
								{
									if(partID == int.Parse(drNode["PartID"].ToString()))
									{
										nodeRow = drNode;
										break;
									}
								}
								
								// NodeID is the key for ports, while images are matched by PartID,
								// so both IDs are needed from the Node row.
								nodeID = int.Parse(nodeRow["NodeID"].ToString());
							
								nodeImageTable = ds.Tables["NodeImage"];
								nodeImageRows = new ArrayList();

								imageTable = ds.Tables["Image"];
								imageRowsList = new ArrayList();

								// Images are joined in two steps, NodeImage rows by PartID and
								// then Image rows by ImageID, keeping the NodeImage order so the
								// first saved image comes first.
								foreach(DataRow nodeImageRow in nodeImageTable.Rows)
								{
									if(int.Parse(nodeImageRow["PartID"].ToString()) == int.Parse(nodeRow["PartID"].ToString()))
									{
										nodeImageRows.Add(nodeImageRow);
									}
								}
								
								foreach(DataRow nodeImageRow in nodeImageRows)
								{
									foreach(DataRow row in imageTable.Rows)
									{
										if(int.Parse(nodeImageRow["ImageID"].ToString()) == int.Parse(row["ImageID"].ToString()))
										{
											imageRowsList.Add(row);
										}
									}
								}

								// A node with no image rows fails here with an index error, which
								// the outer catch reports.
								imgArray = 
									Convert.FromBase64String(((DataRow)imageRowsList[0])["Base64String"].ToString());

								// The stream is rewound before decoding and is left open, because
								// GDI+ needs the source stream for the lifetime of an Image
								// created by FromStream.
								ms = new MemoryStream();

								ms.Write(imgArray, 0, imgArray.Length);

								ms.Position = 0;

								img = System.Drawing.Image.FromStream(ms);

								node.ActiveImage = img;

								// With two or more images, the first becomes the active image and
								// the second the inactive one; with a single image, the same Image
								// object serves for both.
								if(imageRowsList.Count > 1)
								{
									imgArray = 
										Convert.FromBase64String(((DataRow)imageRowsList[1])["Base64String"].ToString());

									ms = new MemoryStream();

									ms.Write(imgArray, 0, imgArray.Length);

									ms.Position = 0;

									img = System.Drawing.Image.FromStream(ms);

									node.InactiveImage = img;
								}
								else
								{
									node.InactiveImage = img;
								}


								// load ports
								portTable = ds.Tables["NodePort"];
								portRowsList = new ArrayList();

								// Ports are matched by the node's NodeID, not by its PartID.
								foreach(DataRow row in portTable.Rows)
								{
									if(int.Parse(row["NodeID"].ToString()) == nodeID)
									{
										portRowsList.Add(row);
									}
								}
								
                                foreach(DataRow row in portRowsList)
								{
									// X and Y are the port centre relative to the node's top-left,
									// as SaveDocument stores them; only FromSpot is read back, and
									// the ToSpot column is ignored.
									port = node.AddPort(-1, 
										new SizeF(float.Parse(row["X"].ToString()),
										float.Parse(row["Y"].ToString())),
                                        int.Parse(row["FromSpot"].ToString()));
									
									// Restoring the port's PartID is what lets the link pass below
									// find this port through doc.FindPart.
									port.PartID = int.Parse(row["PartID"].ToString());

                                    // Live view draws ports without a glyph; the editor shows them
                                    // as triangles.
                                    if (doc.IsLive)
                                    {
                                        port.Style = GoPortStyle.None;                                     
                                    }
                                    else
                                    {
                                        port.Style = GoPortStyle.Triangle;
                                    }
								}
                                

                                

								// An empty binding is skipped, so the node keeps whatever
								// IOBinding it was constructed with.
								if (nodeRow["IOBinding"].ToString() != string.Empty)
								    node.IOBinding = nodeRow["IOBinding"].ToString();

								// The saved description also becomes the hover tooltip.
								node.Description = node.ToolTipText = nodeRow["Description"].ToString();

								node.Left = int.Parse(nodeRow["X"].ToString());
								node.Top = int.Parse(nodeRow["Y"].ToString());

								node.Width = int.Parse(nodeRow["Width"].ToString());
								node.Height = int.Parse(nodeRow["Height"].ToString());

								node.PartID = partID;

								// In live view, devices cannot be dragged, and a controller node's
								// text is cleared.
								if(doc.IsLive)
								{
									node.Movable = false;

									if (node is ControllerNode)
                                        node.Text = "";
                                    
                                    
								}
                                else
                                {
                                    node.Movable = true;
                                }

                                
								node.Reshapable = false;

								// Size is assigned again from the same columns, this time parsed
								// as floats, after the integer Width and Height.
								node.Size = new SizeF(
									float.Parse(nodeRow["Width"].ToString()),
									float.Parse(nodeRow["Height"].ToString()));

								doc.Add(node);

								break;
						}
					}
				}

				// Links are built only after every table has been walked, so all ports with
				// restored PartIDs are already in the document for FindPart.
				linkTable = ds.Tables["Link"];
				linkPointTable = ds.Tables["LinkPoint"];

				fromPartID = -1;
				toPartID = -1;

				link = null;

				// One list is reused for all links and cleared before each one.
				linkPointRowsList = new ArrayList();				
				

				foreach(DataRow dr in linkTable.Rows)
				{
					fromPartID = int.Parse(dr["FromPartID"].ToString());
					toPartID = int.Parse(dr["ToPartID"].ToString());

					partID = int.Parse(dr["PartID"].ToString());

					link = new AquaLink();
					// The cast throws if the found part is not an IGoPort; such an error stops
					// loading of the remaining links.
					link.FromPort = (IGoPort)doc.FindPart(fromPartID);
					link.ToPort = (IGoPort)doc.FindPart(toPartID);

					// load link points
					linkPointRowsList.Clear();

					// Points are picked by the link's PartID in table row order; the Order column
					// is not read, so the sequence relies on rows staying in the order
					// SaveDocument added them.
					foreach(DataRow row in linkPointTable.Rows)
					{
						if(int.Parse(row["PartID"].ToString()) == partID)
						{
							linkPointRowsList.Add(row);
						}
					}

					// The array length equals the number of matching rows; for example, three
					// LinkPoint rows give a three-point stroke.
					linkPointArray = new PointF[linkPointRowsList.Count];

					linkPointCount = 0;

					foreach(DataRow row in linkPointRowsList)
					{
						tempPt = new PointF(
							float.Parse(row["X"].ToString()), 
							float.Parse(row["Y"].ToString()));
						
						linkPointArray[linkPointCount++] = tempPt;
					}
										
					link.SetPoints(linkPointArray);

					doc.LinksLayer.Add(link);
				}
			}
			catch(Exception e)
			{
				// All load failures end here, so loading stops at the first bad row and no error
				// reaches the caller.
				MessageBox.Show(e.Message + "\r\n\r\n" + e.StackTrace);
			}

			return doc;
		}
        /// <summary>
        /// Only advises the user: when write access is missing, it shows help and returns, and the
        /// caller carries on with the write.
        /// </summary>
        private void CheckDirectoryPermissions(string path)
        {
            UnauthorizedAccessExceptionHelper helper = new UnauthorizedAccessExceptionHelper();
            if (!helper.CurrentUserHasWriteAccessToDirectory(path))
            {
                helper.ShowHelp(path);
            }
        }
		/// <summary>
		/// Writes the diagram as linked rows: Node, a per-type table, ports, images, and links with
		/// their points. The permission check only shows help; the write is attempted anyway, and
		/// true is returned only if WriteXml does not throw (a denied write returns false).
		/// </summary>
		public bool SaveDocument(AquaDoc doc, string savePath)
		{
            CheckDirectoryPermissions(Path.GetDirectoryName(savePath));
			// Create Data Set and add doc data to data set
			SeldatixLiveViewDocumentDataSet ds = new SeldatixLiveViewDocumentDataSet();

			// Reused for whichever table the current object writes to.
			DataTable dt = null;
			bool success = false;

			// After the object loop, this holds the NodeID of the last node written, or -1 if
			// none, and that value is stored in every Link row.
			int nodeID = -1;
			int partID = -1;


			// Regular node
			foreach(GoObject obj in doc)
			{
				// Objects that are not labels, annotations or IO nodes are not saved.
				if(obj is IODataLabel)
				{
					IODataLabel ioLabel = (IODataLabel)obj;

					dt = ds.Tables["Node"];

					DataRow nodeRow = dt.NewRow();

					nodeRow["IOBinding"] = ioLabel.IOBinding;
					nodeRow["Description"] = null;

					nodeRow["X"] = ioLabel.Left;
					nodeRow["Y"] = ioLabel.Top;

					nodeRow["Width"] = ioLabel.Width;
					nodeRow["Height"] = ioLabel.Height;

					nodeRow["PartID"] = ioLabel.PartID;

					dt.Rows.Add(nodeRow);

					// NodeID is never set here; it is read back after the row is added, so the
					// typed DataSet must generate it.
					nodeID = int.Parse(nodeRow["NodeID"].ToString());
					partID = int.Parse(nodeRow["PartID"].ToString());

					dt = ds.Tables["IODataLabelNode"];
					
					DataRow ioRow = dt.NewRow();

					ioRow["PartID"] = partID;
					ioRow["NodeID"] = nodeID;

					dt.Rows.Add(ioRow);

				}
				else if(obj is Annotation)
				{
					Annotation annotation = (Annotation)obj;

					dt = ds.Tables["Node"];

					DataRow nodeRow = dt.NewRow();

					nodeRow["X"] = annotation.Left;
					nodeRow["Y"] = annotation.Top;

					partID = annotation.PartID;

					nodeRow["Width"] = annotation.Width;
					nodeRow["Height"] = annotation.Height;

					nodeRow["PartID"] = partID;

					dt.Rows.Add(nodeRow);

					nodeID = int.Parse(nodeRow["NodeID"].ToString());

					DataTable annDT = ds.Tables["AnnotationNode"];

					DataRow annRow = annDT.NewRow();
					annRow["PartID"] = partID;
					annRow["Text"] = annotation.Text;
					
					GoRectangle rect = annotation.Background as GoRectangle;
					// The brush must be a SolidBrush; any other brush throws an
					// InvalidCastException here, outside the try that guards only WriteXml.
					SolidBrush myBrush = (SolidBrush)rect.Brush;

					DataTable colorDT = ds.Tables["Color"];

					// Each annotation adds its own two Color rows and one Font row, and their
					// generated IDs are copied into the annotation row; rows are never shared
					// between annotations.
					DataRow dr = colorDT.NewRow();				
					// Only red, green and blue are stored, so LoadDocument gives the colour back
					// fully opaque.
					dr["Red"] = myBrush.Color.R;
					dr["Green"] = myBrush.Color.G;
					dr["Blue"] = myBrush.Color.B;

					colorDT.Rows.Add(dr);

					annRow["BrushColorID"] = dr["ColorID"];

					dr = colorDT.NewRow();
					dr["Red"] = annotation.Label.TextColor.R;
					dr["Green"] = annotation.Label.TextColor.G;
					dr["Blue"] = annotation.Label.TextColor.B;

					colorDT.Rows.Add(dr);

					annRow["TextColorID"] = dr["ColorID"];

					DataTable fontDT = ds.Tables["Font"];

					DataRow fontRow = fontDT.NewRow();

					fontRow["FamilyName"] = annotation.Label.FamilyName;
					fontRow["Size"] = annotation.Label.FontSize;
					fontRow["Bold"] = annotation.Label.Bold;
					fontRow["Italic"] = annotation.Label.Italic;
					fontRow["Underline"] = annotation.Label.Underline;

					fontDT.Rows.Add(fontRow);

					annRow["FontID"] = fontRow["FontID"];

					annDT.Rows.Add(annRow);
				}
				else if(obj is SeldatixIONode)
				{
					SeldatixIONode node = null;

					DataTable typeTable = null;
					
					// The specific subclasses are tested before the SeldatixIONode fallback, so
					// only a node matching none of them goes to GeneralNode.
					if(obj is SeldatixSensorNode)
					{
						typeTable = ds.Tables["SensorNode"];
                        node = (SeldatixSensorNode)obj;
					}
					else if(obj is SeldatixMeterNode)
					{
						typeTable = ds.Tables["MeterNode"];
                        node = (SeldatixMeterNode)obj;
					}
					else if(obj is SeldatixContactNode)
					{
						typeTable = ds.Tables["ContactNode"];
                        node = (SeldatixContactNode)obj;
					}
					else if(obj is Seldatix420InputNode)
					{
						typeTable = ds.Tables["Input420Node"];
                        node = (Seldatix420InputNode)obj;
					}
					else if(obj is SeldatixRelayNode)
					{
						typeTable = ds.Tables["RelayNode"];
                        node = (SeldatixRelayNode)obj;
					}
					else if(obj is Seldatix420OutputNode)
					{
						typeTable = ds.Tables["Output420Node"];
                        node = (Seldatix420OutputNode)obj;
					}
					else if(obj is ControllerNode)
					{
						typeTable = ds.Tables["ControllerNode"];
                        node = (ControllerNode)obj;
					}
					else if(obj is SeldatixIONode)
					{
						typeTable = ds.Tables["GeneralNode"];
                        node = (SeldatixIONode)obj;
					}                    
                    if (obj is SeldatixIONode)
                    {
                        dt = ds.Tables["Node"];

                        DataRow nodeRow = dt.NewRow();

                        nodeRow["IOBinding"] = node.IOBinding;
                        nodeRow["Description"] = node.Description;

                        nodeRow["X"] = node.Left;
                        nodeRow["Y"] = node.Top;

                        nodeRow["Width"] = node.Width;
                        nodeRow["Height"] = node.Height;

                        partID = node.PartID;
                        nodeRow["PartID"] = partID;

                        dt.Rows.Add(nodeRow);

                        nodeID = int.Parse(nodeRow["NodeID"].ToString());

                        DataRow typeRow = typeTable.NewRow();

                        typeRow["PartID"] = partID;
                        typeRow["NodeID"] = nodeID;

                        typeTable.Rows.Add(typeRow);

                        // Save ports

                        foreach (GoPort port in node.Ports)
                        {
                            DataTable portTable = ds.Tables["NodePort"];
                            DataRow dtPort = portTable.NewRow();

                            dtPort["PartID"] = port.PartID;
                            dtPort["NodeID"] = nodeID;

                            // Stores the port centre relative to the node's top-left; for example,
                            // a port with Left 110 and Width 6 on a node with Left 100 gives X =
                            // 110 - 100 + 3 = 13.
                            dtPort["X"] = port.Left - node.Left + port.Width / 2;
                            dtPort["Y"] = port.Top - node.Top + port.Height / 2;

                            // Both spots are written, though LoadDocument uses only FromSpot.
                            dtPort["FromSpot"] = port.FromSpot;
                            dtPort["ToSpot"] = port.ToSpot;

                            portTable.Rows.Add(dtPort);
                        }

                        // Save images

                        DataTable imageDataTable = ds.Tables["Image"];

                        // Image rows follow the enumeration order of node.Images, and LoadDocument
                        // treats the first as the active image and the second as the inactive one.
                        foreach (Image image in node.Images)
                        {
                            MemoryStream ms = new MemoryStream();

                            // Every diagram image is stored as GIF, whereas SavePalette picks GIF
                            // or JPEG by pixel format.
                            image.Save(ms, ImageFormat.Gif);

                            ms.Close();

                            byte[] imgArray = (byte[])ms.GetBuffer();

                            string imgBase64String = Convert.ToBase64String(imgArray);

                            DataRow imageRow = imageDataTable.NewRow();

                            imageRow["Base64String"] = imgBase64String;

                            imageDataTable.Rows.Add(imageRow);

                            int imageID = int.Parse(imageRow["ImageID"].ToString());

                            DataTable nodeImageDataTable = ds.Tables["NodeImage"];

                            DataRow nodeImageRow = nodeImageDataTable.NewRow();

                            // PartID is stored because LoadDocument joins node images on PartID.
                            nodeImageRow["PartID"] = partID;
                            nodeImageRow["NodeID"] = nodeID;
                            nodeImageRow["ImageID"] = imageID;

                            nodeImageDataTable.Rows.Add(nodeImageRow);
                        }

                    
                    }
				}
			}

			DataTable linkTable = ds.Tables["Link"];
			DataTable linkPointTable = ds.Tables["LinkPoint"];

			DataRow linkRow = null;
			DataRow linkPointRow = null;

			// Every object in the links layer is cast to GoLink; anything else throws here.
			foreach(GoLink link in doc.LinksLayer)
			{
				linkRow = linkTable.NewRow();

				// Link ends are saved by their ports' PartIDs, which match the PartID column in
				// the NodePort rows written above.
				linkRow["FromPartID"] = link.FromPort.PartID;
				linkRow["ToPartID"] = link.ToPort.PartID;

				partID = link.PartID;

				linkRow["PartID"] = partID;
				linkRow["NodeID"] = nodeID;

				// These columns store the bounds' width and height; LoadDocument does not read
				// them.
				linkRow["BoundsX"] = link.Bounds.Width;
				linkRow["BoundsY"] = link.Bounds.Height;

				linkTable.Rows.Add(linkRow);
				
				// Order is one-based; for example, a link with three points writes Order values 1,
				// 2 and 3.
				PointF[] array = (PointF[])link.CopyPointsArray();
				
				for(int i=0;i<array.Length;i++)
				{
					PointF pt = array[i];

					linkPointRow = linkPointTable.NewRow();

					linkPointRow["PartID"] = partID;
					linkPointRow["Order"] = i+1;
					linkPointRow["X"] = pt.X;
					linkPointRow["Y"] = pt.Y;

					linkPointTable.Rows.Add(linkPointRow);						
				}
			}


			// Only an UnauthorizedAccessException is caught, and it leaves success false; other
			// I/O errors from WriteXml reach the caller.
			try
			{
				ds.WriteXml(savePath);

				success = true;
			}
			catch(UnauthorizedAccessException)
			{
			}
            
			return success;
		}

		/// <summary>
		/// Saves the palette's devices as templates under the palette's name. Controller nodes are
		/// excluded, and no position, IOBinding or diagram PartID is kept.
		/// </summary>
		public void SavePalette(SeldatixGoPalette palette)
		{
            SeldatixLiveViewDocumentDataSet ds = new SeldatixLiveViewDocumentDataSet();
				
			DataTable dt = null;
			int nodeID = -1;

			foreach(GoObject obj in palette.Document)
			{
				if(obj is SeldatixIONode && !(obj is ControllerNode))
				{
					SeldatixIONode node = ((SeldatixIONode)obj);

					DataTable typeTable = null;
					
					// There is no ControllerNode case because such nodes are filtered out above.
					if(obj is SeldatixSensorNode)
					{
						typeTable = ds.Tables["SensorNode"];
					}
					else if(obj is SeldatixMeterNode)
					{
						typeTable = ds.Tables["MeterNode"];
					}
					else if(obj is SeldatixContactNode)
					{
						typeTable = ds.Tables["ContactNode"];
					}
					else if(obj is Seldatix420InputNode)
					{
						typeTable = ds.Tables["Input420Node"];
					}
					else if(obj is SeldatixRelayNode)
					{
						typeTable = ds.Tables["RelayNode"];
					}
					else if(obj is Seldatix420OutputNode)
					{
						typeTable = ds.Tables["Output420Node"];
					}
					else if(obj is SeldatixIONode)
					{
						typeTable = ds.Tables["GeneralNode"];
					}

					dt = ds.Tables["Node"];

					DataRow nodeRow = dt.NewRow();

					nodeRow["Description"] = node.Description;

					// The chained assignment sets both Width and Height to 0.
					nodeRow["Width"] = nodeRow["Height"] = 0;

					dt.Rows.Add(nodeRow);

					nodeID = int.Parse(nodeRow["NodeID"].ToString());

					DataRow typeRow = typeTable.NewRow();

					typeRow["NodeID"] = nodeID;
					// Every palette entry and each of its ports gets PartID -1, and NodeImage rows
					// get no PartID, so entries carry no diagram part identity.
					typeRow["PartID"] = -1;

					typeTable.Rows.Add(typeRow);

					
					DataTable imageDataTable = ds.Tables["Image"];

					foreach(System.Drawing.Image image in node.Images)
					{
						MemoryStream ms = new MemoryStream();
						
						// Indexed formats and the 32-, 48- and 64-bit formats listed are saved as
						// GIF; any other format, such as 24bppRgb, is saved as JPEG.
						switch(image.PixelFormat)
						{
							case PixelFormat.Format1bppIndexed:
								image.Save(ms, ImageFormat.Gif);
								break;
							case PixelFormat.Format4bppIndexed:
								image.Save(ms, ImageFormat.Gif);
								break;
							case PixelFormat.Format8bppIndexed:
								image.Save(ms, ImageFormat.Gif);
								break;
							case PixelFormat.Format32bppArgb:
								image.Save(ms, ImageFormat.Gif);
								break;
							case PixelFormat.Format32bppRgb:
								image.Save(ms, ImageFormat.Gif);
								break;
							case PixelFormat.Format48bppRgb:
								image.Save(ms, ImageFormat.Gif);
								break;
							case PixelFormat.Format64bppArgb:
								image.Save(ms, ImageFormat.Gif);
								break;
							default:
								image.Save(ms, ImageFormat.Jpeg);
								break;
						}

						ms.Close();

						byte[] imgArray = (byte[])ms.GetBuffer();

						string imgBase64String = 
							Convert.ToBase64String(imgArray, 0, imgArray.Length);
						
						DataRow imageRow = imageDataTable.NewRow();

						imageRow["Base64String"] = imgBase64String;

						imageDataTable.Rows.Add(imageRow);

						int imageID = int.Parse(imageRow["ImageID"].ToString());

						DataTable nodeImageDataTable = ds.Tables["NodeImage"];

						DataRow nodeImageRow = nodeImageDataTable.NewRow();

						nodeImageRow["NodeID"] = nodeID;
						nodeImageRow["ImageID"] = imageID;

						nodeImageDataTable.Rows.Add(nodeImageRow);						
					}

					foreach(GoPort port in node.Ports)
					{
						DataTable portTable = ds.Tables["NodePort"];
						DataRow toSavePort = portTable.NewRow();

						toSavePort["NodeID"] = nodeID;
						toSavePort["PartID"] = -1;

						// Uses the same centre-relative formula as SaveDocument, built from
						// Location and Size.
						toSavePort["X"] = port.Location.X - node.Left + port.Size.Width / 2;
						toSavePort["Y"] = port.Location.Y - node.Top + port.Size.Height / 2;

						// Both spot columns receive the port's ToSpot value.
						toSavePort["FromSpot"] = toSavePort["ToSpot"] = port.ToSpot;

						bool portExists = false;

						// A port is dropped when a row with the same X, Y and NodeID text already
						// exists; for example, two ports centred at (13, 20) on node 5 produce a
						// single row.
						for(int i=0; i<portTable.Rows.Count; i++)
						{
							DataRow existingPort = portTable.Rows[i];

							if(existingPort["X"].ToString() == toSavePort["X"].ToString() &&
								existingPort["Y"].ToString() == toSavePort["Y"].ToString() &&
								existingPort["NodeID"].ToString() == toSavePort["NodeID"].ToString())
							{
								portExists = true;
								break;
							}
						}

						if(!portExists)
						{
							portTable.Rows.Add(toSavePort);
						}
					}
				}
			}

			// Palettes are kept in a Live View\Palettes folder under the application's startup
			// folder, which is created when missing.
			string savePath = Path.Combine(Application.StartupPath, "Live View\\Palettes");

			if(!Directory.Exists(savePath))
			{
				Directory.CreateDirectory(savePath);
			}

			// The file name is the palette control's Text plus .txp, so the palette must be a
			// Control or this cast throws.
			savePath = Path.Combine(savePath, ((Control)palette).Text + ".txp");

			CheckDirectoryPermissions(Path.GetDirectoryName(savePath));
			// The existing file is deleted first, so a failed WriteXml leaves no palette file
			// behind. A denied write stops the save after the permission message.
			try
			{
				if(File.Exists(savePath))
					File.Delete(savePath);

				ds.WriteXml(savePath);
			}
			catch(UnauthorizedAccessException)
			{
			}
		}
	}
}
