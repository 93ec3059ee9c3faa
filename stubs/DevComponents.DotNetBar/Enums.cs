// Stand-in for the commercial DotNetBar WinForms control suite: the enums the CYTANIX code names.
namespace DevComponents.DotNetBar
{
	#region Enums

	/// <summary>Predefined colour of a tab.</summary>
	public enum eTabItemColor { Default, Teal }

	/// <summary>Layout of the tab strip.</summary>
	public enum eTabLayoutType { FixedWithNavigationBox }

	/// <summary>What caused a tab change.</summary>
	public enum eEventSource { Code }

	/// <summary>Drawing style of a bar (no visible effect here).</summary>
	public enum eDotNetBarStyle { Office2003, StyleManagerControlled }

	/// <summary>Border of a label item.</summary>
	public enum eBorderType { None, SingleLine }

	/// <summary>Direction an item container lays out its sub-items in.</summary>
	public enum eOrientation { Horizontal, Vertical }

	/// <summary>Horizontal alignment of an item container's sub-items (no visible effect here).</summary>
	public enum eHorizontalItemsAlignment { Left, Center }

	/// <summary>Colour table of a ButtonX (no visible effect here).</summary>
	public enum eButtonColor { OrangeWithBackground }

	#endregion
}
