// Stand-in for Gigasoft ProEssentials (see Pesgo.cs): the enumerations the report code sets.
// The numbers are the stand-in's own.
namespace Gigasoft.ProEssentials.Enums
{
	public enum LineType { ThinSolid = 0, Stepped_Down_Line = 1 }
	public enum SGraphPlottingMethod { Line = 1 }
	public enum LineAnnotationType { ThinSolid = 0, Dash = 1 }
	public enum ManualScaleControl { None = 0, MinMax = 1 }
	public enum TAJustification { Left = 0, Center = 1, Right = 2 }
	public enum TABorder { DropShadow = 1 }
	public enum SGraphTALocation { InsideAxis0 = 0, InsideAxis1 = 1, InsideAxis2 = 2, InsideAxis3 = 3, InsideAxis4 = 4, InsideAxis5 = 5 }
	public enum GridStyle { Thin = 0, Dot = 1 }
	public enum AllowZooming { None = 0, HorzAndVert = 1 }
	public enum ZoomStyle { FramedRect = 1 }
	public enum QuickStyle { MediumInset = 1 }
	public enum LegendLocation { Bottom = 1 }
	public enum CursorMode { NoCursor = 0, DataSquare = 1 }
	public enum CursorPromptStyle { None = 0 }
	public enum MultiAxisStyle { MultiAxes = 0, Overlap = 1 }
}
