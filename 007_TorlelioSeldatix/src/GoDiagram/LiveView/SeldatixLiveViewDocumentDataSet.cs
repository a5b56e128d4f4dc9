using System;
using System.Data;

namespace Torlelio.Seldatix.GoDiagram.LiveView
{
	/// <summary>
	/// The tables of a Live View diagram (.txv) and of a palette (.txp), written and read as DataSet
	/// XML. Nodes come first, their type rows after (the node types before the labels and
	/// annotations, so that loading adds the nodes and their ports first), then images, ports and
	/// links. The *ID key columns count up by themselves; nothing else is unique.
	/// </summary>
	[Serializable]
	public class SeldatixLiveViewDocumentDataSet : DataSet
	{
		public SeldatixLiveViewDocumentDataSet()
		{
			this.DataSetName = "SeldatixLiveViewDocumentDataSet";
			this.Namespace = "http://tempuri.org/SeldatixLiveViewDocumentDataSet.xsd";

			this.AddTable("Node", "NodeID", "PartID:int", "IOBinding:string", "Description:string", "X:int", "Y:int", "Width:int", "Height:int");
			this.AddTable("Color", "ColorID", "Red:int", "Green:int", "Blue:int");
			this.AddTable("Font", "FontID", "FamilyName:string", "Size:int", "Bold:bool", "Italic:bool", "Underline:bool");
			foreach (string nodeType in new string[] { "GeneralNode", "SensorNode", "MeterNode", "ContactNode", "Input420Node", "RelayNode", "Output420Node", "ControllerNode", "IODataLabelNode" })
				this.AddTable(nodeType, null, "PartID:int", "NodeID:int");
			this.AddTable("AnnotationNode", null, "PartID:int", "NodeID:int", "Text:string", "BrushColorID:int", "TextColorID:int", "FontID:int");
			this.AddTable("Image", "ImageID", "Base64String:string");
			this.AddTable("NodeImage", null, "PartID:int", "NodeID:int", "ImageID:int");
			this.AddTable("NodePort", null, "PartID:int", "NodeID:int", "X:float", "Y:float", "FromSpot:int", "ToSpot:int");
			this.AddTable("Link", null, "PartID:int", "FromPartID:int", "ToPartID:int", "NodeID:int", "BoundsX:float", "BoundsY:float");
			this.AddTable("LinkPoint", null, "PartID:int", "Order:int", "X:float", "Y:float");
		}

		/// <summary>Adds a table with an optional auto-numbered key column and "Name:type" columns.</summary>
		private void AddTable(string name, string autoID, params string[] columns)
		{
			DataTable table = new DataTable(name);
			if (autoID != null)
			{
				DataColumn id = table.Columns.Add(autoID, typeof(int));
				id.AutoIncrement = true;
				id.AutoIncrementSeed = 1;
				id.AutoIncrementStep = 1;
			}
			foreach (string column in columns)
			{
				string[] parts = column.Split(':');
				Type type;
				switch (parts[1])
				{
					case "int": type = typeof(int); break;
					case "float": type = typeof(float); break;
					case "bool": type = typeof(bool); break;
					default: type = typeof(string); break;
				}
				table.Columns.Add(parts[0], type);
			}
			this.Tables.Add(table);
		}
	}
}
