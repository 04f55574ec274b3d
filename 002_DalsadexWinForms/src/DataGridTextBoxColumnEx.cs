using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
namespace Dalsadex.WinForms
{
	// The delegates DataGridCellChangeEventHandler and DataGridCellPaintEventHandler are declared in DataGridCheckBoxXColumn.cs.
	/// <summary>
	/// Text column that lets handlers recolor or refont a cell before painting, veto entering edit
	/// mode, and veto or observe a commit.
	/// </summary>
	public class DataGridTextBoxColumnEx : DataGridTextBoxColumn	{
		#region public event CellPainting
		/// <summary>
		/// Represents the method that will handle the CellPainting event of this column.
		/// </summary>
		public event DataGridCellPaintEventHandler CellPainting;
		/// <summary>
		/// Represents the method that will handle the CellPainting event of this column.
		/// </summary>
		/// <param name="e"><see cref="T:DataGridCellPaintEventArgs"/> that contains the event data</param>
		protected virtual void OnCellPainting(DataGridCellPaintEventArgs e)
		{
			if (CellPainting != null)
				CellPainting(this,e);
		}
		#endregion
		#region CellEditing
		public event DataGridCellChangeEventHandler CellEditing;
		/// <summary>
		/// Represents the method that will handle the CellEditing event of this column.
		/// </summary>
		/// <param name="e"><see cref="T:DataGridCellChangeEventArgs"/> that contains the event data</param>
		protected virtual void OnCellEditing(DataGridCellChangeEventArgs e)
		{
			if (CellEditing != null)
				CellEditing(this,e);
		}
		#endregion
		#region public event CellValueChanging
		public event DataGridCellChangeEventHandler CellValueChanging;
		protected virtual void OnCellCommitting(DataGridCellChangeEventArgs e)
		{
			if (CellValueChanging != null)
				CellValueChanging(this,e);
		}
		#endregion
		#region CellValueChanged
		public event DataGridCellChangeEventHandler CellValueChanged;
		protected virtual void OnCellCommitted(DataGridCellChangeEventArgs e)
		{
			if (CellValueChanged != null)
				CellValueChanged(this,e);
		}
		#endregion
		#region Public protected method Edit
		/// <summary>
		/// Called when the <see cref="P:DataGridTextBoxColumn.TextBox"/> enters edit mode
		/// </summary>
		/// <param name="source">Underlying currency manager for the row cell being entered into edit mode</param>
		/// <param name="rowNum">Line that contains the cell that started the edit mode</param>
		/// <param name="bounds">On screen coordinates of text entry area</param>
		/// <param name="readOnly">Edit mode is read-only</param>
		/// <param name="cellIsVisible">Cell visibility</param>
		protected override void Edit(CurrencyManager source, int rowNum, Rectangle bounds, bool readOnly, string instantText, bool cellIsVisible)
		{
			// The column index is looked up on every call, so it follows the column's current
			// position in the table style.
			DataGridCellChangeEventArgs editArgs=new DataGridCellChangeEventArgs(rowNum,
				DataGridTableStyle.GridColumnStyles.IndexOf(this),GetColumnValueAtRow(source,rowNum));
			OnCellEditing(editArgs);
			// A handler that sets Cancel keeps the cell out of edit mode; the base edit never
			// runs.
			if (!editArgs.Cancel)
				base.Edit (source, rowNum, bounds, readOnly, instantText, cellIsVisible);
		}
		#endregion
		#region Public protected method Commit
		/// <summary>
		/// Commits new value to backing store
		/// </summary>
		/// <param name="dataSource">Currency manager of container</param>
		/// <param name="rowNum">Row number being edited</param>
		protected override bool Commit(CurrencyManager dataSource, int rowNum)
		{
			bool committed=true;
			DataGridCellChangeEventArgs changeArgs=new DataGridCellChangeEventArgs(rowNum,
				DataGridTableStyle.GridColumnStyles.IndexOf(this),TextBox.Text,
				GetColumnValueAtRow(dataSource,rowNum));
			// Handlers see the typed text as the proposed value and the stored value as the
			// current one, and can veto the commit.
			OnCellCommitting(changeArgs);
			// When the commit is vetoed, no base commit runs, no committed event is raised, and
			// true is returned.
			if (!changeArgs.Cancel)
			{
				committed=base.Commit (dataSource, rowNum);
				// Writing the row back can move the currency position, so the grid is put back on
				// the edited row.
				if (rowNum!=dataSource.Position)
					DataGridTableStyle.DataGrid.CurrentRowIndex=rowNum;
				changeArgs.Cancel=false;
				// After the commit, the event's current value is set to the proposed one, so
				// committed handlers see the new value in both.
				changeArgs.CurrentValue=changeArgs.ProposedValue;
				OnCellCommitted(changeArgs);
			}
			return committed;
		}
		#endregion
		#region Public protected method Paint
		/// <summary>
		/// Draw the cell contents of a <see cref="NDataGridTableStyle"/>
		/// </summary>
		/// <param name="g">Graphics to draw</param>
		/// <param name="bounds">Area of cell on screen (in total coordinates grid)</param>
		/// <param name="source">Data table container</param>
		/// <param name="rowNum">Row number</param>
		/// <param name="backBrush">Brush for background</param>
		/// <param name="foreBrush">Brush for foreground</param>
		/// <param name="alignToRight">Block column alignay right</param>
		protected override void Paint(Graphics g, Rectangle bounds, CurrencyManager source, int rowNum, 
			Brush backBrush, Brush foreBrush,bool alignToRight)
		{
			object cellValue = GetColumnValueAtRow(source, rowNum);
			int columnIndex=DataGridTableStyle.GridColumnStyles.IndexOf (this);
			DataGridCellPaintEventArgs paintArgs=new DataGridCellPaintEventArgs(rowNum,columnIndex,cellValue);
			OnCellPainting(paintArgs);
			if (paintArgs!=null)
			{
				if (paintArgs.BackBrush!=null)
					backBrush=paintArgs.BackBrush;
				if (paintArgs.ForeBrush!=null)
					foreBrush=paintArgs.ForeBrush;
			}
			// A custom font switches to self-drawn text, cut to the number of whole character
			// cells that fit.
			if (paintArgs!=null && paintArgs.TextFont!=null)
			{
				g.FillRectangle (backBrush, bounds);
				// The width of one "c" is taken as the cell width of every character, so narrower
				// letters may leave space and wider ones may overflow.
				SizeF sizeChar=g.MeasureString("c",paintArgs.TextFont,20,StringFormat.GenericTypographic);
				int charWidth = Convert.ToInt32(Math.Ceiling(sizeChar.Width));
				string str=paintArgs.CellValue.ToString();
				// For example, a 75-pixel cell with 8-pixel characters shows at most 9 characters.
				int numVisibleChars=Math.Min(str.Length,
					(bounds.Width/charWidth));
				g.DrawString (str.Substring(0,numVisibleChars) , paintArgs.TextFont, foreBrush, bounds.X,bounds.Y+2);
			}
			else
				base.Paint (g,bounds,source,rowNum,backBrush,foreBrush,alignToRight);
			// The args are disposed only when the painting handler asked for it through
			// DisposeByPainter.
			if (paintArgs!=null && paintArgs.DisposeByPainter)
				paintArgs.Dispose();
		}
		#endregion
		#region protected override GetColumnValueAtRow
		protected override object GetColumnValueAtRow(CurrencyManager source, int rowNum)
		{
			// A failed lookup or a null value is returned as DBNull, so painting and event code
			// never receive null.
			object cellValue=DBNull.Value;
			try
			{
				cellValue=base.GetColumnValueAtRow (source, rowNum);
			}
			catch {};
			if (cellValue==null)
				cellValue=DBNull.Value;
			return cellValue;
		}
		#endregion
		#region protected override SetColumnValueAtRow
		protected override void SetColumnValueAtRow(CurrencyManager source, int rowNum, object value)
		{
			// is a DataView?
			DataView dv=source.List as DataView;
			if (dv!=null)
			{
				// The row count is recorded first, because a set that makes the row leave the
				// filtered view shows up as a lower count.
				int countBefore=source.Count;
				base.SetColumnValueAtRow (source, rowNum, value);
				// The row dropped out of the view, so the view is refreshed to show the change.
				if (source.Count<countBefore)
				{
					source.Refresh();
				}
				else
				{
					// This is a reference comparison, so boxed values that are equal still get
					// written again.
					object storedValue=dv[rowNum][this.MappingName];
					if (storedValue!=value)
						dv[rowNum][this.MappingName]=value;
					if (source.Count>countBefore)
						dv.Delete (countBefore);
					source.Refresh();
				}
			}
			else
				base.SetColumnValueAtRow (source, rowNum, value);
		}
		#endregion
		/// <summary>
		/// Behavior MaxLength of TextBox
		/// </summary>
		[DefaultValue(0), 
			Category("TextBox"), 
			Description("Specifies the maximum number of characters that can be entered into the control.")]
		public int MaxLength
		{
			get{return this.TextBox.MaxLength;}
			set{this.TextBox.MaxLength=value;}
		}
		[Category("TextBox")]
		[DefaultValue(typeof(CharacterCasing), "Normal")] 
		public CharacterCasing CharacterCasing
		{
			get	{return this.TextBox.CharacterCasing;	}
			set{this.TextBox.CharacterCasing=value;}
		}
		[Category("TextBox")]
		[Description("Gets or sets the shortcut menu associated with the control.")]
		[DefaultValue(null)]
		public System.Windows.Forms.ContextMenu ContextMenu
		{
			get{return this.TextBox.ContextMenu;}
			set{this.TextBox.ContextMenu=value;}
		}
		[Category("TextBox")]
		[Description("The foreground color used to display text on the control")]
		public Color ForeColor
		{
			get{return this.TextBox.ForeColor;}
			set{this.TextBox.ForeColor=value;}
		}
		[Category("TextBox")]
		[Description("The background color used to display the face of the control")]
		public Color BackColor
		{
			get{return this.TextBox.BackColor;}
			set{this.TextBox.BackColor=value;}
		}
	}
}
