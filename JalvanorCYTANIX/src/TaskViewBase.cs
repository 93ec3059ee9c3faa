/*
 * Base tab page for a task view, with defaults that subclasses override: an empty caption, the
 * default tab colour, activation hooks that do nothing, and start arguments that are never
 * handled. TaskViewContainerBase calls these hooks when its selected tab changes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Jalvanor.CYTANIX;
using DevComponents.DotNetBar;
namespace Jalvanor.CYTANIX
{
public class TaskViewBase : System.Windows.Forms.UserControl
{
	private System.ComponentModel.IContainer components;
	public TaskViewBase()
	{
		InitializeComponent();
	}

	public virtual String Caption
	{
		get
		{	return String.Empty; }
	}

	public virtual eTabItemColor TabItemColor
	{
		get
		{	return eTabItemColor.Default; }
	}

	public virtual void BecomeActive()
	{
	}

	/// <summary>
	/// Returning false keeps this view selected, because the container then cancels the tab change.
	/// </summary>
	public virtual bool BecomeInactive()
	{
		return true;
	}

	public virtual bool ProcessStartArg(String StartArg)
	{
		return false;
	}

	public System.Drawing.Point GetUpperLeftLocationPointToScreen()
	{
		return this.PointToScreen(System.Drawing.Point.Empty);
	}

	public System.Drawing.Point GetLowerRightLocationPointToScreen()
	{
		// Width and Height lie one pixel beyond the last pixel, so this is the screen point just
		// past the view's lower-right corner.
		return this.PointToScreen(new System.Drawing.Point(this.Width, this.Height));
	}

	protected override void Dispose( bool disposing )
	{
		if( disposing )
		{
			if(components != null)
			{
				components.Dispose();
			}
		}
		base.Dispose( disposing );
	}

	#region Vom Designer erzeugter Code
	private void InitializeComponent()
	{
		this.SuspendLayout();
		// 
		// TaskViewBase
		// 
		this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.BackColor = System.Drawing.Color.Transparent;
		this.ForeColor = System.Drawing.Color.Black;
		this.Name = "TaskViewBase";
		this.Size = new System.Drawing.Size(790, 510);
		this.ResumeLayout(false);
	}
	#endregion
}
}
