/*
 * Extends the Windows Forms grid so that, while the key in AutoSelectKey is held, moving the mouse
 * over a row or double-clicking it makes that row the only selected one. Both mouse overrides run
 * the base handling first and then HandleAutoSelect. TableStyles is re-exposed only to attach a
 * designer editor.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace Dalsadex.WinForms
{
	/// <summary>
	/// Inherits <see cref="T:DataGrid"/> with behavior AutoSelect rows with ctrl+click in grid and
	/// with graphic <see cref="T:DataGridCellPaintEventArgs"/> in columns.
	/// </summary>
	[ToolboxBitmap(typeof(System.Windows.Forms.DataGrid))]
	[DefaultProperty("DataSource")]
	[DefaultEvent("DoubleClick")]
	public class NDataGrid : DataGrid
	{
		#region Publics
		public NDataGrid()
		{
		}
		/// <summary>
		/// GetKeyState sets the high-order bit for a key that is down, so the returned short is
		/// negative; HandleAutoSelect relies on that sign.
		/// </summary>
		[DllImport("user32.dll")] private static extern short GetKeyState(int nVirtKey); 
		private Keys _autoSelectKey=Keys.LControlKey;
		[Description("Key combination with the mouse to automatic row selection.")]
		[DefaultValue(Keys.LControlKey)]
		public Keys AutoSelectKey 
		{
			get{return _autoSelectKey;}  
			set{_autoSelectKey=value;}  
		}
		/// <summary>
		/// Selection line under mouse
		/// </summary>
		protected virtual void HandleAutoSelect(MouseEventArgs e)
		{
			DataGrid.HitTestInfo hitTestInfo = this.HitTest(e.X,e.Y);
			// Row is negative when the point is off any data row. Clicks is 0 during a move and 1
			// on a single press, so a plain click is left to the base grid. A row that is already
			// selected is skipped, so the selection is not reset again on every move.
			if(hitTestInfo.Row >= 0 && e.Clicks != 1 
				&& !this.IsSelected(hitTestInfo.Row)
				&& NDataGrid.GetKeyState((int)AutoSelectKey) < 0 )
			{
				this.ResetSelection();
				this.Select(hitTestInfo.Row);
			}
		}
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown (e);
			HandleAutoSelect(e);
		}
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove (e);
			HandleAutoSelect(e);
		}
		#endregion
		/// <summary>
		/// The designer's collection editor for table styles creates NDataGridTableStyle items.
		/// </summary>
		[ Editor(typeof(NDataGridTableStylesCollection), typeof(UITypeEditor))]
		public new GridTableStylesCollection TableStyles 
		{
			get{return base.TableStyles;}
		}	}
}
