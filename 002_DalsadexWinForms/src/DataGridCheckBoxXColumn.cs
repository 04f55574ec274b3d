/*
 * Supplies a Windows Forms DataGrid column style that draws each cell as a check box and edits the
 * current cell with one shared DataGridCheckBox control, plus the EventArgs types its events
 * carry. Paint draws every row from the stored value, except the row being edited, which shows the
 * control's unsaved value. Edit raises a cancelable CellEditing event, loads the stored value into
 * the control, records the source, row and column, and positions and shows the control. Commit
 * raises a cancelable CellValueChanging event, writes the value back through SetColumnValueAtRow
 * and then raises CellValueChanged. Abort and ConcedeFocus hide the control. The control, its
 * edit-mode flag, _isEditing, _rowNum, _colNum, _source and _oldCheckValue are shared state
 * between these grid callbacks and the control's change handlers, which report the row and column
 * that Edit last recorded.
 */
namespace Dalsadex.WinForms
{
    using System;
    using System.Windows.Forms;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Data;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Diagnostics;

    /// <summary>
    /// Signature for CellPainting, whose arguments can carry a font and brushes for one cell.
    /// </summary>
    public delegate void DataGridCellPaintEventHandler(Object sender, DataGridCellPaintEventArgs e);
    /// <summary>
    /// Signature shared by CheckValueChanged, CellEditing, CellValueChanging and CellValueChanged.
    /// </summary>
    public delegate void DataGridCellChangeEventHandler(Object sender, DataGridCellChangeEventArgs e);

    // class DataGridCellChangeEventArgs
    #region DataGridCellChangeEventArgs class

    public class DataGridCellChangeEventArgs : EventArgs
    {
        /// <summary>
        /// Holds a cell position with its stored and proposed values; a handler that sets Cancel
        /// stops Edit or Commit from going further.
        /// </summary>
        private DataGridCell _cell;
        private object _currentValue;
        private object _proposedValue;
        private bool _cancel;

        /// <summary>
        /// This form leaves CurrentValue null, which the setter stores as DBNull.
        /// </summary>
        public DataGridCellChangeEventArgs(int row, int col, Object proposedValue)
            : this(new DataGridCell(row, col), proposedValue, null)
        {
        }
        public DataGridCellChangeEventArgs(int row, int col, Object proposedValue, Object currentValue)
            : this(new DataGridCell(row, col), proposedValue, currentValue)
        {
        }

        /// <summary>
        /// Values go through the properties rather than the fields, so a null argument arrives as
        /// DBNull.
        /// </summary>
        public DataGridCellChangeEventArgs(DataGridCell cell, Object proposedValue, Object currentValue)
        {
            _cell = cell;
            this.CurrentValue = currentValue;
            this.ProposedValue = proposedValue;
            _cancel = false;
        }

        public DataGridCell Cell
        {
            get { return _cell; }
            set { _cell = value; }
        }
        public Object CurrentValue
        {
            get { return _currentValue; }
            set
            {
                // Null becomes DBNull.Value, which matches what GetColumnValueAtRow returns for an
                // empty or unreadable cell, so handlers test for a single kind of empty.
                if (value == null) value = Convert.DBNull;
                _currentValue = value;
            }
        }
        public Object ProposedValue
        {
            get { return _proposedValue; }
            set
            {
                if (value == null) value = Convert.DBNull;
                _proposedValue = value;
            }
        }
        /// <summary>
        /// Edit and Commit read this right after raising their events; true skips the edit or the
        /// write.
        /// </summary>
        public bool Cancel
        {
            get { return _cancel; }
            set { _cancel = value; }
        }
    }

    #endregion

    // class DataGridCellPaintEventArgs
    #region DataGridCellPaintEventArgs class

    public class DataGridCellPaintEventArgs : EventArgs, IDisposable
    {
        /// <summary>
        /// The font and brushes start null so that a paint handler can supply its own.
        /// </summary>
        private DataGridCell _cell;
        private Object _cellValue;
        private Font _textFont;
        private Brush _backBrush;
        private Brush _foreBrush;
        private bool _disposeByPainter;

        public DataGridCellPaintEventArgs(int row, int col, Object cellValue)
            : this(new DataGridCell(row, col), cellValue)
        {
        }

        public DataGridCellPaintEventArgs(DataGridCell cell, Object cellValue)
        {
            _cell = cell;
            _cellValue = cellValue;
            _textFont = null;
            _backBrush = null;
            _foreBrush = null;
            _disposeByPainter = false;
        }

        public DataGridCell Cell
        {
            get { return _cell; }
            set { _cell = value; }
        }

        public Object CellValue
        {
            get { return _cellValue; }
            set { _cellValue = value; }
        }

        public Font TextFont
        {
            get { return _textFont; }
            set { _textFont = value; }
        }

        public Brush ForeBrush
        {
            get { return _foreBrush; }
            set { _foreBrush = value; }
        }

        public Brush BackBrush
        {
            get { return _backBrush; }
            set { _backBrush = value; }
        }

        public bool DisposeByPainter
        {
            get { return _disposeByPainter; }
            set { _disposeByPainter = true; }
        }
        /// <summary>
        /// Releases whichever font and brushes were assigned and then nulls the fields, so a second
        /// call finds nothing to release.
        /// </summary>
        public void Dispose()
        {
            // Serialises concurrent Dispose calls on the same instance.
            lock (this)
            {
                // Each release is in its own try, so a failure on one resource still lets the
                // others be released.
                try { if (_textFont != null) _textFont.Dispose(); }
                catch { }
                _textFont = null;
                try { if (_backBrush != null) _backBrush.Dispose(); }
                catch { }
                _backBrush = null;
                try { if (_foreBrush != null) _foreBrush.Dispose(); }
                catch { }
                _foreBrush = null;
            }
        }
    }

    #endregion

    // class DataGridCheckBox   CheckBox control used within DataGridCheckBoxColumn
    #region class DataGridCheckBox

    [ToolboxItem(false),
    DesignTimeVisible(false)]
    public class DataGridCheckBox : NCheckBox
    {
        /// <summary>
        /// Grid the control is placed in, set from the column's SetDataGridInColumn.
        /// </summary>
        private DataGrid _dataGrid;
        /// <summary>
        /// True from the first Edit of a cell until Commit, Abort or EndEdit; the column's
        /// CheckValueChanged handler marks an edit only while this is set.
        /// </summary>
        private bool _isInEditOrNavigateMode;

        public void SetDataGrid(DataGrid parentGrid)
        {
            _dataGrid = parentGrid;
        }

        public bool IsInEditOrNavigateMode
        {
            get { return _isInEditOrNavigateMode; }
            set { _isInEditOrNavigateMode = value; }
        }

        /// <summary>
        /// Returning true marks Tab as processed, so Tab never reaches the base key processing;
        /// every other key goes to NCheckBox unchanged.
        /// </summary>
        protected override bool ProcessKeyMessage(ref Message msg)
        {
            // For key messages WParam holds the virtual-key code, which maps directly onto Keys.
            Keys keyCode = (Keys)msg.WParam;

            switch (keyCode)
            {
                case Keys.Tab:
                    return true;
                default:
                    break;
            }

            return base.ProcessKeyMessage(ref msg);
        }

        /// <summary>
        /// Lets the column run the control's click handling as if the user had clicked it; Edit
        /// uses it when the mouse is inside the cell.
        /// </summary>
        internal void OnClickInternal()
        {
            this.OnClick(EventArgs.Empty);
        }

    }

    #endregion

    #region class DataGridCheckBoxColumn

    /// <summary>
    /// A single DataGridCheckBox serves every row; only the current cell's editor is ever shown.
    /// </summary>
    public class DataGridCheckBoxColumn : DataGridColumnStyle
    {
        /// <summary>
        /// Raised from the control's CheckStateChanged, with the previous value as CurrentValue.
        /// </summary>
        public event DataGridCellChangeEventHandler CheckValueChanged;
        protected virtual void OnCheckValueChanged(DataGridCellChangeEventArgs e)
        {
            if (CheckValueChanged != null)
                CheckValueChanged(this, e);
        }

        public event DataGridCellPaintEventHandler CellPainting;
        protected virtual void OnCellPainting(DataGridCellPaintEventArgs e)
        {
            if (CellPainting != null)
                CellPainting(this, e);
        }

        public event DataGridCellChangeEventHandler CellEditing;
        protected virtual void OnCellEditing(DataGridCellChangeEventArgs e)
        {
            if (CellEditing != null)
                CellEditing(this, e);
        }

        /// <summary>
        /// Raised by OnCellCommitting before the write; a handler that sets Cancel skips both the
        /// write and CellValueChanged.
        /// </summary>
        public event DataGridCellChangeEventHandler CellValueChanging;
        protected virtual void OnCellCommitting(DataGridCellChangeEventArgs e)
        {
            if (CellValueChanging != null)
                CellValueChanging(this, e);
        }

        public event DataGridCellChangeEventHandler CellValueChanged;
        protected virtual void OnCellCommitted(DataGridCellChangeEventArgs e)
        {
            if (CellValueChanged != null)
                CellValueChanged(this, e);
        }

        /// <summary>
        /// Side length in pixels of the drawn and edited box, used by the bounds and size
        /// calculations.
        /// </summary>
        private static readonly int _idealCheckSize = 14;
        private DataGridCheckBox _checkBox;
        /// <summary>
        /// These start as the system window colours; DetectBrushChanges replaces them when the
        /// table style's colours differ.
        /// </summary>
        private SolidBrush _backBrush = (SolidBrush)SystemBrushes.Window;
        private SolidBrush _foreBrush = (SolidBrush)SystemBrushes.WindowText;
        /// <summary>
        /// CurrencyManager from the latest Edit, refreshed by EndEdit.
        /// </summary>
        private CurrencyManager _source;
        /// <summary>
        /// _rowNum and _colNum hold the cell the editor was last placed on and label the
        /// CheckValueChanged events.
        /// </summary>
        private int _rowNum;
        private int _colNum;
        /// <summary>
        /// Value before the latest check change, sent as CurrentValue of CheckValueChanged and then
        /// replaced.
        /// </summary>
        private object _oldCheckValue;
        /// <summary>
        /// Extra pixel added to the box size for minimum and preferred sizes, giving 14 + 1 = 15.
        /// </summary>
        private int _xyMargin;
        /// <summary>
        /// Set once the value has really been changed; Commit writes only while this is true, and
        /// Paint shows the unsaved value only for that row.
        /// </summary>
        private bool _isEditing;
        /// <summary>
        /// Hidden label, used only as a coordinate frame in IsCursorInside.
        /// </summary>
        private Label _boundLabel;

        public DataGridCheckBoxColumn() : base()
        {
            _checkBox = new DataGridCheckBox();
            _checkBox.Text = string.Empty;
            _checkBox.IsInEditOrNavigateMode = false;
            _checkBox.Visible = false;
            _checkBox.CheckValueChanged += new EventHandler(_checkBox_CheckValueChanged);
            _checkBox.CheckStateChanged += new EventHandler(_checkBox_CheckStateChanged);

            _xyMargin = 1;
            // Starts from the control's NullValue, so the first CheckValueChanged has a defined
            // previous value.
            _oldCheckValue = this.NullValue;
            _boundLabel = new Label();
            _boundLabel.Visible = false;
        }
        /// <summary>
        /// Every member except the constructor reaches the control through this property, so a
        /// subclass can supply its own editor.
        /// </summary>
        [Browsable(false)]
        protected virtual DataGridCheckBox DataGridCheckBox
        {
            get { return _checkBox; }
        }

        /// <summary>
        /// These designer properties forward straight to the editing control, so they change its
        /// appearance and menu, not the painted cells.
        /// </summary>
        [Category("CheckBox")]
        [Description("The foreground color used to display text on the control")]
        public Color ForeColor
        {
            get { return DataGridCheckBox.ForeColor; }
            set { DataGridCheckBox.ForeColor = value; }
        }
        [Category("CheckBox")]
        [Description("The background color used to display the face of the control")]
        public Color BackColor
        {
            get { return DataGridCheckBox.BackColor; }
            set { DataGridCheckBox.BackColor = value; }
        }
        [DefaultValue(null)]
        [Category("CheckBox")]
        [Description("Gets or sets the shortcut menu associated with the combo box")]
        public ContextMenu ContextMenu
        {
            get { return DataGridCheckBox.ContextMenu; }
            set { DataGridCheckBox.ContextMenu = value; }
        }
        // CheckBox Properties
        [DefaultValue("")]
        [TypeConverter(typeof(StringConverter))]
        [Category("CheckBox")]
        public object NullValue
        {
            get { return DataGridCheckBox.NullValue; }
            set { DataGridCheckBox.NullValue = value; }
        }
        [TypeConverter(typeof(StringConverter))]
        [Category("CheckBox")]
        [DefaultValue("Y")]
        public object TrueValue
        {
            get { return DataGridCheckBox.TrueValue; }
            set { DataGridCheckBox.TrueValue = value; }
        }
        [DefaultValue("N")]
        [TypeConverter(typeof(StringConverter))]
        [Category("CheckBox")]
        public object FalseValue
        {
            get { return DataGridCheckBox.FalseValue; }
            set { DataGridCheckBox.FalseValue = value; }
        }
        /// <summary>
        /// Allowing null turns on the control's third state; Paint draws an Indeterminate value as
        /// a mixed box.
        /// </summary>
        [Category("CheckBox")]
        [DefaultValue(false)]
        [TypeConverter(typeof(StringConverter))]
        public bool AllowNull
        {
            get { return DataGridCheckBox.ThreeState; }
            set { DataGridCheckBox.ThreeState = value; }
        }
        /// <summary>
        /// When the control has focus, focus goes back to the grid first, so hiding the control
        /// does not leave the grid without keyboard focus.
        /// </summary>
        protected virtual void HideEditBox()
        {
            if (DataGridCheckBox.Focused &&
                DataGridTableStyle != null &&
                DataGridTableStyle.DataGrid != null &&
                DataGridTableStyle.DataGrid.CanFocus)
            {
                DataGridTableStyle.DataGrid.Focus();
            }
            DataGridCheckBox.Visible = false;
        }
        /// <summary>
        /// Clearing edit mode makes the next Edit reload the value from the source; the
        /// invalidations repaint the column and the grid.
        /// </summary>
        protected virtual void EndEdit()
        {
            DataGridCheckBox.IsInEditOrNavigateMode = false;
            this.Invalidate();
            DataGridTableStyle.DataGrid.Invalidate();
            if (_source != null)
                _source.Refresh();
        }

        /// <summary>
        /// The cached brushes are kept unless a colour changed; a table style BackColor of Red
        /// against a window-coloured brush creates a new red SolidBrush.
        /// </summary>
        private void DetectBrushChanges()
        {
            if (DataGridTableStyle != null)
            {
                if (!_backBrush.Color.Equals(DataGridTableStyle.BackColor))
                    _backBrush = new SolidBrush(DataGridTableStyle.BackColor);
                if (!_foreBrush.Color.Equals(DataGridTableStyle.ForeColor))
                    _foreBrush = new SolidBrush(DataGridTableStyle.ForeColor);
            }
        }

        /// <summary>
        /// Places the hidden label over the cell and converts the cursor position into its client
        /// coordinates. The test uses a strict &gt; 0, so a cursor at X or Y = 0 counts as outside,
        /// while X = Width or Y = Height counts as inside.
        /// </summary>
        protected virtual bool IsCursorInside(Rectangle bounds)
        {
            _boundLabel.Bounds = bounds;
            // The screen bounds only provide a Rectangle to carry the cursor point; only its X and
            // Y are tested after conversion.
            Rectangle mouseScreenCoordinate = Screen.PrimaryScreen.Bounds;
            mouseScreenCoordinate.X = Cursor.Position.X;
            mouseScreenCoordinate.Y = Cursor.Position.Y;
            Rectangle mouseClientCoordinate = _boundLabel.RectangleToClient(mouseScreenCoordinate);
            if (mouseClientCoordinate.X > 0 && mouseClientCoordinate.Y > 0 &&
                mouseClientCoordinate.X <= bounds.Width && mouseClientCoordinate.Y <= bounds.Height)
                return true;
            return false;
        }
        /// <summary>
        /// Hides the editor and leaves edit mode without calling SetColumnValueAtRow, so nothing is
        /// written to the source.
        /// </summary>
        protected override void Abort(int rowNum)
        {
            HideEditBox();
            EndEdit();
        }

        /// <summary>
        /// Returns true even when a handler cancels or an exception occurs, so the grid treats
        /// every commit as successful; exceptions only go to debug output.
        /// </summary>
        protected override bool Commit(CurrencyManager dataSource, int rowNum)
        {
            try
            {
                // ProposedValue is the control's value and CurrentValue the value held in the
                // source.
                DataGridCellChangeEventArgs e = new DataGridCellChangeEventArgs(rowNum, _colNum, DataGridCheckBox.CheckValue, GetColumnValueAtRow(dataSource, rowNum));
                OnCellCommitting(e);
                if (!e.Cancel)
                {
                    DataGridCheckBox.Visible = false;
                    DataGridCheckBox.IsInEditOrNavigateMode = false;
                    // If the value was not changed since Edit, nothing is written, but
                    // CellValueChanged is still raised.
                    if (_isEditing)
                    {
                        _isEditing = false;
                        SetColumnValueAtRow(dataSource, rowNum, DataGridCheckBox.CheckValue);
                        // If the currency position has moved off the committed row, the grid's
                        // current row is set back to it.
                        if (dataSource.Position != rowNum)
                            DataGridTableStyle.DataGrid.CurrentRowIndex = rowNum;
                    }
                    e.Cancel = false;
                    // Committed handlers see CurrentValue and ProposedValue both equal to the new
                    // value.
                    e.CurrentValue = e.ProposedValue;
                    OnCellCommitted(e);
                }
            }
            catch (Exception e)
            {
                Debug.Write(e.Message);
            }
            return true;
        }
        /// <summary>
        /// Writes only when the list is a DataView; for any other list this does nothing.
        /// </summary>
        protected override void SetColumnValueAtRow(CurrencyManager source, int rowNum, Object value)
        {
            DataView dataView = source.List as DataView;
            if (dataView != null)
            {
                // Row count before the write, used to detect whether the write changed how many
                // rows the view shows.
                int dvCount = source.Count;
                try
                {
                    base.SetColumnValueAtRow(source, rowNum, value);
                }
                catch
                {
                }
                // The view shows fewer rows after the base write: a new row gets the value
                // instead. With 5 rows the count drops to 4; AddNew and EndEdit raise it again,
                // and if it reaches 6, the row at index 5 is deleted.
                if (source.Count < dvCount)
                {
                    DataRowView drView = dataView.AddNew();
                    if (!(drView.IsEdit))
                        drView.BeginEdit();

                    drView[this.MappingName] = value;
                    drView.EndEdit();
                    if (source.Count > dvCount) dataView.Delete(dvCount);
                    source.Refresh();
                }
                else
                {
                    try
                    {
                        // != on object compares references, so a boxed value equal to the stored
                        // one is still written again.
                        Object storedValue = dataView[rowNum][this.MappingName];
                        if (storedValue != value)
                            dataView[rowNum][this.MappingName] = value;
                        if (source.Count > dvCount) dataView.Delete(dvCount);
                        source.Refresh();
                    }
                    catch
                    {
                    }
                }
            }
        }
        /// <summary>
        /// Called when the grid takes focus away from the column; it only hides the control and
        /// leaves edit state for Commit or Abort.
        /// </summary>
        protected override void ConcedeFocus()
        {
            HideEditBox();
        }
        protected override void Edit(CurrencyManager source,
            int rowNum,
            Rectangle bounds,
            bool readOnly,
            string instantText,
            bool cellIsVisible)
        {
            // The three-argument form passes the stored value as ProposedValue, and CurrentValue
            // becomes DBNull.
            DataGridCellChangeEventArgs e = new DataGridCellChangeEventArgs(rowNum, _colNum, GetColumnValueAtRow(source, rowNum));
            OnCellEditing(e);
            if (!e.Cancel)
            {
                if (!readOnly && !this.ReadOnly)
                {
                    // Only the first Edit of an edit session loads the value and records source,
                    // row and column; later calls while in edit mode only reposition and show the
                    // control.
                    if (!DataGridCheckBox.IsInEditOrNavigateMode)
                    {
                        _oldCheckValue = this.GetColumnValueAtRow(source, rowNum);
                        DataGridCheckBox.CheckValue = _oldCheckValue;
                        DataGridCheckBox.IsInEditOrNavigateMode = true;
                        _source = source;
                        _colNum = this.DataGridTableStyle.GridColumnStyles.IndexOf(this);
                        _rowNum = rowNum;
                        // A click inside the cell runs the control's click handling at once, so
                        // one click both selects the cell and acts on the box; keyboard navigation
                        // into the cell does not.
                        if (IsCursorInside(bounds))
                        {
                            _isEditing = true;
                            DataGridCheckBox.OnClickInternal();
                            ColumnStartedEditing(DataGridCheckBox);
                        }
                    }
                    if (cellIsVisible)
                    {
                        // Any exception from setting Bounds is swallowed, so the control may keep
                        // its previous position.
                        try { DataGridCheckBox.Bounds = CalculateCheckBoxBound(bounds, false); }
                        catch { }

                        DataGridCheckBox.BringToFront();
                        DataGridCheckBox.Visible = true;
                        DataGridCheckBox.Focus();
                    }
                }
                // Invalidating with _rowNum set lets Paint draw the dashed outline on this row.
                if (DataGridCheckBox.Visible)
                {
                    _rowNum = rowNum;
                    DataGridTableStyle.DataGrid.Invalidate();
                }
            }
        }
        /// <summary>
        /// Centres a 14-pixel square in the cell: bounds (100, 40, 50, 20) give (118, 43, 14, 14).
        /// A cell narrower than 14 shrinks the width to the cell's width, but the height stays 14.
        /// Only the second path clamps X and Y at 0.
        /// </summary>
        protected virtual Rectangle CalculateCheckBoxBound(Rectangle bounds, bool alignToRight)
        {
            if (alignToRight)
                return new Rectangle(bounds.X + (bounds.Width - _idealCheckSize) / 2,
                                bounds.Y + (bounds.Height - _idealCheckSize) / 2,
                                (bounds.Width < _idealCheckSize) ? bounds.Width : _idealCheckSize,
                                _idealCheckSize);
            return new Rectangle(Math.Max(0, bounds.X + (bounds.Width - _idealCheckSize) / 2),
                            Math.Max(0, bounds.Y + (bounds.Height - _idealCheckSize) / 2),
                            (bounds.Width < _idealCheckSize) ? bounds.Width : _idealCheckSize,
                            _idealCheckSize);
        }
        /// <summary>
        /// Height is 15 pixels whatever the value.
        /// </summary>
        protected override int GetMinimumHeight()
        {
            return _idealCheckSize + _xyMargin;
        }
        protected override int GetPreferredHeight(Graphics g, object value)
        {
            return _idealCheckSize + _xyMargin;
        }
        protected override Size GetPreferredSize(Graphics g, object value)
        {
            return new Size(_idealCheckSize + _xyMargin, _idealCheckSize + _xyMargin);
        }
        /// <summary>
        /// The Paint overloads chain: this one assumes left-to-right layout, and the next one
        /// supplies the column's cached brushes.
        /// </summary>
        protected override void Paint(Graphics g, Rectangle bounds, CurrencyManager source, int rowNum)
        {
            this.Paint(g, bounds, source, rowNum, false);
        }
        protected override void Paint(Graphics g, Rectangle bounds, CurrencyManager source, int rowNum, bool alignToRight)
        {
            this.DetectBrushChanges();
            this.Paint(g, bounds, source, rowNum, _backBrush, _foreBrush, alignToRight);
        }
        protected override void Paint(Graphics g,
            Rectangle bounds,
            CurrencyManager source,
            int rowNum,
            Brush backBrush,
            Brush foreBrush,
            bool alignToRight)
        {
            // Only the row being edited after a real change shows the control's unsaved value;
            // other rows read the source.
            object curValue = ((_isEditing) && (_rowNum == rowNum)) ? DataGridCheckBox.CheckValue : GetColumnValueAtRow(source, rowNum);
            CheckState curCheckState = DataGridCheckBox.FromCheckValue(curValue);
            Rectangle rect = CalculateCheckBoxBound(bounds, alignToRight);

            // Excluding the box rectangle from the clip keeps the background fill out of the area
            // where the box is drawn; the saved clip is restored before drawing the box.
            Region savedClip = g.Clip;
            g.ExcludeClip(rect);
            g.FillRectangle(backBrush, bounds);
            g.Clip = savedClip;

            if (curCheckState == CheckState.Indeterminate)
                ControlPaint.DrawMixedCheckBox(g, rect, ButtonState.Checked);
            else if (curCheckState == CheckState.Checked)
                ControlPaint.DrawCheckBox(g, rect, ButtonState.Checked);
            else
                ControlPaint.DrawCheckBox(g, rect, ButtonState.Normal);
            // A dashed rectangle in the grid's selection colour, inset by one pixel, marks the
            // cell that holds the visible editor.
            if ((DataGridCheckBox.Visible) && (_rowNum == rowNum))
            {
                bounds.Inflate(-1, -1);
                using (Pen outlinePen = new Pen(DataGridTableStyle.DataGrid.SelectionBackColor))
                {
                    outlinePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
                    g.DrawRectangle(outlinePen, bounds);
                }
                bounds.Inflate(1, 1);
            }
        }

        /// <summary>
        /// Moves the control and the hidden label out of any previous grid and into the new one, so
        /// both use the new grid's coordinates, as Edit and IsCursorInside require.
        /// </summary>
        protected override void SetDataGridInColumn(DataGrid value)
        {
            base.SetDataGridInColumn(value);
            if (DataGridCheckBox.Parent != null)
                DataGridCheckBox.Parent.Controls.Remove(DataGridCheckBox);
            if (value != null)
                value.Controls.Add(DataGridCheckBox);

            if (_boundLabel.Parent != null)
                _boundLabel.Parent.Controls.Remove(_boundLabel);
            if (value != null)
                value.Controls.Add(_boundLabel);
            DataGridCheckBox.SetDataGrid(value);
        }
        /// <summary>
        /// Both a failed read and a null value become DBNull, so Edit, Commit and Paint always
        /// receive a non-null value.
        /// </summary>
        protected override Object GetColumnValueAtRow(CurrencyManager source, int rowNum)
        {
            Object ret = Convert.DBNull;
            try
            {
                ret = base.GetColumnValueAtRow(source, rowNum);
            }
            catch
            {
            }
            return (ret == null) ? Convert.DBNull : ret;
        }

        /// <summary>
        /// While in edit mode, any value change marks the edit so that Commit writes it, and tells
        /// the grid that editing started.
        /// </summary>
        private void _checkBox_CheckValueChanged(object sender, EventArgs e)
        {
            if (DataGridCheckBox.IsInEditOrNavigateMode)
            {
                _isEditing = true;
                ColumnStartedEditing(DataGridCheckBox);
            }
        }

        /// <summary>
        /// Reports each check state change with the cached previous value, then caches the new
        /// value for the next report.
        /// </summary>
        private void _checkBox_CheckStateChanged(object sender, EventArgs e)
        {
            DataGridCellChangeEventArgs eventArgs = new DataGridCellChangeEventArgs(_rowNum, _colNum, DataGridCheckBox.CheckValue, _oldCheckValue);
            OnCheckValueChanged(eventArgs);
            _oldCheckValue = DataGridCheckBox.CheckValue;
        }

    }
    #endregion class DataGridCheckBoxColumn    
}
