using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Dalsadex.WinForms
{

    public class DataGridComboBoxColumn : DataGridColumnStyle
    {
        #region Events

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
#endregion

        #region Fields

        // Back/fore color brushes.
        SolidBrush _backBrush = (SolidBrush)SystemBrushes.Window;
        SolidBrush _foreBrush = (SolidBrush)SystemBrushes.WindowText;
        #endregion

        #region Constructors

        /// <summary>
        /// Allocate/initialize instance.
        /// </summary>
        public DataGridComboBoxColumn()
            : base()
        {
            // The column owns one shared combo box, reused for every cell it edits and hidden when
            // not editing.
            _comboBox = new DataGridComboBox();
            _comboBox.IsInEditOrNavigateMode = false;
            _comboBox.Visible = false;
            // Restricted entry is on by default, matching the DefaultValue(true) shown on the
            // column's DisableEntryNotInList.
            _comboBox.DisableEntryNotInList = true;
            _comboBox.SelectionChangeCommitted += _comboBox_SelectionChangeCommitted;
            _comboBox.TextChanged += _comboBox_TextChanged;

            // Margins in pixels used to inset the editor and the painted text inside the cell.
            _widthMargin = 2;
            _heightMargin = 1;
            _lastText = string.Empty;
            _oldText = string.Empty;
        }
        #endregion

        #region Public properties

        /// <summary>
        /// Access to internal combo box, so that all its properties can be easly configured.
        /// </summary>
        [Browsable(false)]
        protected virtual DataGridComboBox DataGridComboBox
        {
            get { return _comboBox; }
        }
        /// <summary>
        /// Access to internal combo box, so that all its properties can be easly configured.
        /// </summary>
        [Browsable(false)]
        public virtual NComboBox ComboBox
        {
            get { return _comboBox; }
        }
        #region Combo box controlled properties

        /// <summary>
        /// Gets or sets desired ComboBox style.
        /// </summary>
        [Category("ComboBox"),
        DescriptionAttribute("Controls the appearance and functionality of the combo box"),
        DefaultValue(ComboBoxStyle.DropDown),
        RefreshProperties(RefreshProperties.Repaint)]
        public ComboBoxStyle DropDownStyle
        {
            get { return DataGridComboBox.DropDownStyle; }
            set { DataGridComboBox.DropDownStyle = value; }
        }

        /// <summary>
        /// Gets or sets indication of combo box autocompletion.
        /// </summary>
        [Category("ComboBox"),
        Description("Determine whether the edit portion supports autocompletion or not, applies only when DropDownStyle is DropDown"),
        DefaultValue(true)]
        public bool AutoComplete
        {
            get { return DataGridComboBox.AutoComplete; }
            set { DataGridComboBox.AutoComplete = value; }
        }

        /// <summary>
        /// Gets or sets indication of combo box list entry
        /// </summary>
        [Category("ComboBox"),
        Description("Disable data entry/typing if value is not in list.  Only work if AutoComplete is enabled."),
        DefaultValue(true)]
        public bool DisableEntryNotInList
        {
            get { return DataGridComboBox.DisableEntryNotInList; }
            set { DataGridComboBox.DisableEntryNotInList = value; }
        }

        /// <summary>
        /// Gets or sets desired color for combo box foreground
        /// </summary>
        [Category("ComboBox"),
        Description("The foreground color used to display text on the control")]
        public Color ForeColor
        {
            get { return DataGridComboBox.ForeColor; }
            set { DataGridComboBox.ForeColor = value; }
        }

        /// <summary>
        /// Gets or sets desired color for combo box background
        /// </summary>
        [Category("ComboBox"),
        Description("The background color used to display the face of the control")]
        public Color BackColor
        {
            get { return DataGridComboBox.BackColor; }
            set { DataGridComboBox.BackColor = value; }
        }



        /// <summary>
        /// Gets or sets desired combo box width
        /// </summary>
        [Category("ComboBox"),
        Description("Gets or sets the width of the of the drop-down portion of a combo box"),
        DefaultValue(100)]
        public int DropDownWidth
        {
            get { return DataGridComboBox.DropDownWidth; }
            set { DataGridComboBox.DropDownWidth = value; }
        }
        
        /// <summary>
        /// Gets or sets desired combo box width
        /// </summary>
        [Category("Layout"),
        LocalizableAttribute(true), 
        DefaultValueAttribute(100)] 
        public override int Width
        {
            get { return base.Width; }
            set { base.Width = value; }
        }

        /// <summary>
        /// Gets or sets desired number of items in drop down list
        /// </summary>
        [Category("ComboBox"),
        Description("The maximum number of entries to display in the drop down list"),
        DefaultValue(8)]
        public int MaxDropDownItems
        {
            get { return DataGridComboBox.MaxDropDownItems; }
            set { DataGridComboBox.MaxDropDownItems = value; }
        }
        
        /// <summary>
        /// Gets or sets desired maximum length of entered text
        /// </summary>
        [Category("ComboBox"),
        Description("Specifies the maximum number of characters that can be entered into the combo box"),
        DefaultValue(0)]
        public int MaxLength
        {
            get { return DataGridComboBox.MaxLength; }
            set { DataGridComboBox.MaxLength = value; }
        }
        
        /// <summary>
        /// Gets or sets desired casing for combo box text
        /// </summary>
        [Category("ComboBox"),
        Description("Determines whether the edit portion modifies the case of characters as they are typed and also the case of the characters in the list portion"),
        DefaultValue(CharacterCasing.Normal)]
        public CharacterCasing CharacterCasing
        {
            get { return DataGridComboBox.CharacterCasing; }
            set { DataGridComboBox.CharacterCasing = value; }
        }

        /// <summary>
        /// Gets or sets desired context menu
        /// </summary>
        [Category("ComboBox"),
        Description("Gets or sets the shortcut menu associated with the combo box"),
        DefaultValueAttribute(null)]
        public ContextMenu ContextMenu
        {
            get { return DataGridComboBox.ContextMenu; }
            set { DataGridComboBox.ContextMenu = value; }
        }

        /// <summary>
        /// Gets or sets data source.
        /// </summary>
        [Category("ComboBoxData"),
        Description("Indicates the list that this control will use to get it's items"),
        DefaultValue(null),
        TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design"),
		RefreshProperties(RefreshProperties.Repaint)]
        public object DataSource
        {
            get { return DataGridComboBox.DataSource; }
            set { DataGridComboBox.DataSource = value; }
        }

        /// <summary>
        /// Gets or sets desired property to display for combo box items.
        /// </summary>
        [Category("ComboBoxData"),
        Description("Indicates the property to display for the items in the control"),
        DefaultValue(""),
        TypeConverter("System.Windows.Forms.Design.DataMemberFieldConverter, System.Design"),
        Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor,System.Drawing")] 
        public string DisplayMember
        {
            get { return DataGridComboBox.DisplayMember; }
            set { DataGridComboBox.DisplayMember = value; }
        }

        /// <summary>
        /// Gets or sets desired property to use as actual value for combo box items.
        /// </summary>
        [Category("ComboBoxData"),
        Description("Indicates the property to use as the actual value for the items in the control"),
        DefaultValue(""),
        Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor,System.Drawing")]
        public string ValueMember
        {
            get { return DataGridComboBox.ValueMember; }
            set { DataGridComboBox.ValueMember = value; }
        }
        #endregion
        #endregion

        #region Protected methods

        /// <summary>
        /// Hide combo box that is used to display and enter cell value.
        /// </summary>
        protected virtual void HideEditBox()
        {
            // If code currently uses combo box to enter data, "return focus" to data grid.
            if (DataGridComboBox.Focused && DataGridTableStyle != null && DataGridTableStyle.DataGrid != null
                    && DataGridTableStyle.DataGrid.CanFocus)
                DataGridTableStyle.DataGrid.Focus();
            DataGridComboBox.Visible = false;
        }

        /// <summary>
        /// Gets cell or parent row out of edit/navigation mode.
        /// </summary>
        protected virtual void EndEdit()
        {
            // Scroll handling was attached when the editor was shown; it is detached here so
            // handlers do not pile up across edits.
            DataGridTableStyle.DataGrid.Scroll -= this.DataGrid_Scroll;
            // The combo box leaves edit mode when the edit ends.
            this.DataGridComboBox.IsInEditOrNavigateMode = false;
            this.Invalidate();
            DataGridTableStyle.DataGrid.Invalidate();
            // _source is only set once an edit has started, so it can still be null here.
            if (_source != null)
                _source.Refresh();
        }

        /// <summary>
        /// Gets text that will be displayed by the combo box.
        /// </summary>
        /// <returns>Text that will be displayted in the cell.</returns>
        protected virtual string GetDisplayText()
        {
            object value = GetColumnValueAtRow(_source, _rowNum);
            // A missing value is treated as DBNull so it displays NullText.
            if (value == null)
                value = Convert.DBNull;
            return GetDisplayText(value);
        }

        /// <summary>
        /// Gets formatted string with null text 
        /// </summary>
        /// <param name="value">value being formatted</param>
        /// <returns>string representation of the value</returns>
        protected virtual string GetDisplayText(object value)
        {
            //test for ValueMember property
            string valueMember = this.DataGridComboBox.ValueMember;

            //set up a default value
            object ret = NullText;

            //null values get the null text
            if (Convert.IsDBNull(value) || value == null)
            {
                ret = NullText;
            }
            else
            {
                //with a value member, look the value up in the item list
                if (valueMember.Length > 0)
                {
                    //write the object to its text representation
                    //against another column
                    try
                    {
                        //get the currency manager holding the combo box items
                        CurrencyManager itemsManager = this.DataGridTableStyle.DataGrid.BindingContext[_comboBox.DataSource] as CurrencyManager;
                        //get the view of the data store
                        DataView itemsView = itemsManager.List as DataView;

                        //set the return string to the result of the lookup
                        for (int i = 0; i < itemsView.Count; i++)
                        {
                            //match found
                            if ((value == null && itemsView[i][this.DataGridComboBox.ValueMember] == null)
                                || value.Equals(itemsView[i][this.DataGridComboBox.ValueMember]))
                            {
                                // First match wins; when no item has this key, the result stays
                                // NullText.
                                ret = itemsView[i][this.DataGridComboBox.DisplayMember];
                                break;
                            }
                        }
                    }
                    catch
                    {
                    }
                }
                else
                {
                    // Without a ValueMember the raw value's text is shown unchanged.
                    return value.ToString();
                }
            }
            return ret.ToString();
        }


        /// <summary>
        /// Actually paint the cell in the style specified.
        /// </summary>
        /// <param name="g">Graphics object to paint on.</param>
        /// <param name="bounds">Cell bounds.</param>
        /// <param name="displayText">Text to paint.</param>
        /// <param name="alignToRight">Align text to the right side of cell boundaries.</param>
        protected virtual void PaintText(Graphics g, Rectangle bounds, string displayText, bool alignToRight)
        {
            // Brushes are refreshed from the table style before each plain paint, so color changes
            // in the style show up.
            DetectBrushChanges();
            PaintText(g, bounds, displayText, _backBrush, _foreBrush, alignToRight);
        }

        protected virtual void PaintText(Graphics g, Rectangle textBounds, string displayText,
            Brush backBrush, Brush foreBrush, bool alignToRight)
        {
            Rectangle rect = textBounds;
            StringFormat format = new StringFormat();
            if (alignToRight)
                format.FormatFlags |= StringFormatFlags.DirectionRightToLeft;

            // Cell alignment maps Left to Near, Right to Far and anything else to Center.
            format.Alignment = (Alignment == HorizontalAlignment.Left) ? StringAlignment.Near :
                (Alignment == HorizontalAlignment.Right) ? StringAlignment.Far : StringAlignment.Center;

            format.FormatFlags |= StringFormatFlags.NoWrap;
            g.FillRectangle(backBrush, rect);
            // The vertical offset uses the width margin. Example: with margin 2 the text starts 4
            // pixels down, while the height shrinks by 2 * _heightMargin, 2 pixels.
            rect.Offset(0, 2 * _widthMargin);
            rect.Height -= 2 * _heightMargin;
            g.DrawString(displayText, DataGridTableStyle.DataGrid.Font, foreBrush, rect, format);
            format.Dispose();
        }

        /// <summary>
        /// Check and update (if needed) brushes.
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
        /// When derived, enacts special rules for null columns before a commit operation.
        /// </summary>
        protected override void EnterNullValue()
        {
            // Null is only entered while the editor is visible and in edit mode, and never for a
            // read-only column.
            if (!this.ReadOnly && this.DataGridComboBox.Visible && this.DataGridComboBox.IsInEditOrNavigateMode)
            {
                this.DataGridComboBox.Text = this.NullText;
                this.DataGridComboBox.IsInEditOrNavigateMode = false;
                if(DataGridTableStyle != null && DataGridTableStyle.DataGrid != null)
                    ColumnStartedEditing(this.ComboBox);
            }
        }

        /// <summary>
        /// Abort edit of specified row.
        /// </summary>
        /// <param name="rowNum">Row num that cell edition should abort.</param>
        protected override void Abort(int rowNum)
        {
            // Hide edition combo box.
            HideEditBox();
            // Get cell or parent out of edit/navigation mode.
            EndEdit();
        }

        /// <summary>
        /// Applies pending text changes.
        /// </summary>
        /// <param name="dataSource"></param>
        /// <param name="rowNum"></param>
        /// <returns></returns>
        protected override bool Commit(CurrencyManager dataSource, int rowNum)
        {
            // The proposed value is the combo's selected value and the current value is the stored
            // cell value; handlers can cancel the commit.
            DataGridCellChangeEventArgs args = new DataGridCellChangeEventArgs(rowNum, _colNum, DataGridComboBox.SelectedValue, GetColumnValueAtRow(dataSource, rowNum));
            OnCellCommitting(args);

            // Do changes only if commit operation hasn't been cancelled.
            if (!args.Cancel)
            {
                // Hide combo box.
                DataGridComboBox.Visible = false;
                // Check if there are any changes to apply...
                if (_isEditing)
                {
                    // The flag is cleared before writing, so a commit that fails is not retried
                    // with the same pending text.
                    _isEditing = false;
                    try
                    {
                        object columnValue = null;
                        try
                        {
                            if(DataGridComboBox.ValueMember.Length > 0)
                            {
                                // With a ValueMember, the item is found by its display text and
                                // its value is stored; without one, the text is stored.
                                DataGridComboBox.SelectedIndex = this.DataGridComboBox.FindStringExact(_lastText);
                                columnValue = DataGridComboBox.SelectedValue;
                            }
                            else
                                columnValue = _lastText;
                        }
                        catch { }
                        
                        if (columnValue == null)
                            columnValue = Convert.DBNull;

                        //set value if it doesn't equal the prevoius value
                        object previousColumnValue = Convert.DBNull;
                        try
                        {
                            previousColumnValue = DataGridTableStyle.DataGrid[rowNum, _colNum];
                        }
                        catch { }

                        // This compares references, so equal boxed values still cause a write.
                        if (columnValue != previousColumnValue)
                            SetColumnValueAtRow(dataSource, rowNum, columnValue);
                    }
                    catch
                    {
                        // A failed write returns false, which tells the grid the commit did not
                        // succeed; the editor is already hidden.
                        return false;
                    }

                    // Change current cell if user is working in new row
                    if (dataSource.Position != rowNum)
                        DataGridTableStyle.DataGrid.CurrentRowIndex = rowNum;

                    // Get out of edit/navigation mode
                    EndEdit();
                }
                // Handlers of the committed event get the proposed value as both current and
                // proposed.
                args.Cancel = false;
                args.CurrentValue = args.ProposedValue;
                OnCellCommitted(args);
            }
            // A cancelled commit still returns true, so the grid treats it as done and keeps the
            // old value.
            return true;
        }
        /// <summary>
        /// When derrived, adds a new row if the value is entered in the new row, otherwise accept the changes
        /// </summary>
        /// <param name="source"></param>
        /// <param name="rowNum"></param>
        /// <param name="value"></param>
        protected override void SetColumnValueAtRow(CurrencyManager source, int rowNum, object value)
        {
            DataView dv = source.List as DataView;
            if (dv != null)
            {
                //note row count before the edit
                int preEditCount = source.Count;

                // Write errors reach Commit, which then reports the commit as failed.
                base.SetColumnValueAtRow(source, rowNum, value);

                //if the row count decreased then the row left the view, which is refreshed
                if (source.Count < preEditCount)
                {
                    source.Refresh();
                }
                else
                {
                    object storedValue = dv[rowNum][this.MappingName];
                    //avoid the delete-refresh below
                    if (storedValue != value)
                        dv[rowNum][this.MappingName] = value;

                    //don't know what would cause the row to increase, but it is known now that cell update
                    //update actually does that
                    if (source.Count > preEditCount)
                        dv.Delete(preEditCount);

                    source.Refresh();
                }
            }
            else
                base.SetColumnValueAtRow(source, rowNum, value);
        }

        /// <summary>
        /// Reaction to focus concede request.
        /// </summary>
        protected override void ConcedeFocus()
        {
            HideEditBox();
        }

        /// <summary>
        /// Actually edits cell inside grid.
        /// </summary>
        /// <param name="source">Data source.</param>
        /// <param name="rowNum">Row number.</param>
        /// <param name="bounds">Rectangle bounds where cell should be edited.</param>
        /// <param name="readOnly">Is cell read only.</param>
        /// <param name="instantText">Not used.</param>
        /// <param name="cellIsVisible"></param>
        protected override void Edit(CurrencyManager source, int rowNum, Rectangle bounds, bool readOnly,
                                     string instantText, bool cellIsVisible)
        {
            DataGridCellChangeEventArgs args = new DataGridCellChangeEventArgs(rowNum, _colNum, GetColumnValueAtRow(source, rowNum));
            OnCellEditing(args);
            if (!args.Cancel)
            {
                {
                    // Initialize edition if needed.
                    if (!readOnly && !ReadOnly)
                    {
                        // Edit state is captured only on the first entry; later calls during the
                        // same edit just reposition the editor.
                        if (!this.DataGridComboBox.IsInEditOrNavigateMode)
                        {
                            this.DataGridComboBox.IsInEditOrNavigateMode = true;
                            _source = source;
                            // The column index is read from the table style here, so commit events
                            // report the current column position.
                            _colNum = DataGridTableStyle.GridColumnStyles.IndexOf(this);
                            _oldText = GetDisplayText();
                        }
                        if (cellIsVisible)
                        {
                            // Insets the editor inside the cell. Example: margins 2 and 1 on a 100
                            // by 20 cell give a box at +2,+2 of size 98 by 18.
                            bounds.Offset(_widthMargin, 2 * _heightMargin);
                            bounds.Width -= _widthMargin;
                            bounds.Height -= 2 * _heightMargin;
                            DataGridComboBox.Bounds = bounds;
                            DataGridComboBox.BringToFront();
                            DataGridComboBox.Visible = true;
                            DataGridComboBox.Focus();
                            // Scrolling hides the editor; EndEdit removes this handler.
                            DataGridTableStyle.DataGrid.Scroll += this.DataGrid_Scroll;
                        }
                    }
                }
                // If edition is bounded to cell that is visible, make sure that it is displayd at right position and visible.
                if (DataGridComboBox.Visible)
                {
                    _rowNum = rowNum;
                    //skip the index-search operation
                    string s = _isEditing ? _lastText : GetDisplayText();
                    try
                    {
                        // No exact match gives -1, which leaves nothing selected.
                        DataGridComboBox.SelectedIndex = this.DataGridComboBox.FindStringExact(s);
                    }
                    catch
                    {
                        DataGridComboBox.SelectedIndex = -1;
                    }
                    //have to invalidate everything due to scrolling.
                    DataGridTableStyle.DataGrid.Invalidate();
                }
            }
        }

        /// <summary>
        /// When derived, gets the minimum height required to display a cell.
        /// </summary>
        /// <returns></returns>
        protected override int GetMinimumHeight()
        {
            // Example: with FontHeight 13 and margin 1 the minimum height is 17.
            return this.FontHeight + _heightMargin + 3;
        }

        /// <summary>
        /// When derived, gets the preferred height of a cell based on its specified value.
        /// </summary>
        /// <param name="g"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        protected override int GetPreferredHeight(Graphics g, object value)
        {
            int numLines = 0;
            int index = 0;

            try
            {

                string displayString = GetDisplayText(value);

                // Counts lines by searching for newlines after the current index; an empty string
                // counts as no lines.
                while (index != -1 && index < displayString.Length)
                {
                    index = displayString.IndexOf(Environment.NewLine, index + 1);
                    numLines++;
                }
            }
            catch
            { }

            // Example: two lines at FontHeight 13 and margin 1 give 27.
            return (this.FontHeight * numLines)
                + _heightMargin;
        }

        /// <summary>
        /// When derived, gets the preferred size of a cell based on its value.
        /// </summary>
        /// <param name="g"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        protected override Size GetPreferredSize(Graphics g, object value)
        {
            Size retSize = Size.Ceiling(g.MeasureString(GetDisplayText(value), DataGridTableStyle.DataGrid.Font));
            // One pixel is added for the grid line unless grid lines are turned off.
            retSize.Width += _widthMargin * 2 + (DataGridTableStyle.GridLineStyle == DataGridLineStyle.None ? 0 : 1);
            retSize.Height += _heightMargin;

            return retSize;
        }

        /// <summary>
        /// Paint cell without moving cell into edit mode.
        /// </summary>
        /// <param name="g">Graphics object to paint on.</param>
        /// <param name="bounds">Cell bounds.</param>
        /// <param name="source">Source iterator.</param>
        /// <param name="rowNum">Row number.</param>
        protected override void Paint(Graphics g, Rectangle bounds, CurrencyManager source, int rowNum)
        {
            Paint(g, bounds, source, rowNum, false);
        }

        /// <summary>
        /// Paint cell without moving cell into edit mode.
        /// </summary>
        /// <param name="g">Graphics object to paint on.</param>
        /// <param name="bounds">Cell bounds.</param>
        /// <param name="source">Source iterator.</param>
        /// <param name="rowNum">Row number.</param>
        /// <param name="alignToRight">Align text to the right side of cell boundaries.</param>
        protected override void Paint(Graphics g, Rectangle bounds, CurrencyManager source, int rowNum, bool alignToRight)
        {
            string displayText = GetDisplayText(GetColumnValueAtRow(source, rowNum));
            PaintText(g, bounds, displayText, alignToRight);
        }
        /// <summary>
        /// Paint cell without moving cell into edit mode.
        /// </summary>
        /// <param name="g">Graphics object to paint on.</param>
        /// <param name="bounds">Cell bounds.</param>
        /// <param name="source">Source iterator.</param>
        /// <param name="rowNum">Row number.</param>
        /// <param name="backBrush">Background brush.</param>
        /// <param name="foreBrush">Foreground brush.</param>
        /// <param name="alignToRight">Align text to the right side of cell boundaries.</param>
        protected override void Paint(Graphics g, Rectangle bounds, CurrencyManager source, int rowNum,
                                      Brush backBrush, Brush foreBrush, bool alignToRight)
        {
            string displayText = GetDisplayText(GetColumnValueAtRow(source, rowNum));
            PaintText(g, bounds, displayText, backBrush, foreBrush, alignToRight);
        }

        /// <summary>
        /// Override SetDataGridInColumn to hook on parental data grid while it is known.
        /// </summary>
        /// <param name="value">Parent data grid object.</param>
        protected override void SetDataGridInColumn(DataGrid value)
        {
            base.SetDataGridInColumn(value);
            // The shared editor is moved from its old parent to the new grid, so it appears in
            // only one grid.
            if (DataGridComboBox.Parent != null)
                DataGridComboBox.Parent.Controls.Remove(this.ComboBox);
            if (value != null)
                value.Controls.Add(this.ComboBox);
            DataGridComboBox.SetDataGrid(value);
        }

        protected override object GetColumnValueAtRow(CurrencyManager source, int rowNum)
        {
            object v = Convert.DBNull;
            try
            {
                // Read errors, such as an out-of-range row, yield DBNull instead of an exception.
                v = base.GetColumnValueAtRow(source, rowNum);
            }
            catch
            {
            }
            return (v==null) ? Convert.DBNull : v;
        }
        #endregion

        #region Event handling

        /// <summary>
        /// Handle Scroll event from data grid in order to hide it (if opened) and repaint cell.
        /// </summary>
        /// <param name="sender">Data grid that fired event.</param>
        /// <param name="e">Event</param>
        void DataGrid_Scroll(object sender, System.EventArgs e)
        {
            HideEditBox();
        }

        void _comboBox_SelectionChangeCommitted(object sender, System.EventArgs e)
        {
            // Last text is recorded on every change so Commit can find the chosen item by its
            // text.
            _lastText = DataGridComboBox.Text;
            if (DataGridComboBox.IsInEditOrNavigateMode)
            {
                _isEditing = true;
                ColumnStartedEditing(ComboBox);
            }
        }

        void _comboBox_TextChanged(object sender, System.EventArgs e)
        {
            _lastText = DataGridComboBox.Text;
            // Typed changes count as an edit only while the list is dropped down; choosing an item
            // always counts.
            if (DataGridComboBox.IsInEditOrNavigateMode && DataGridComboBox.DroppedDown)
            {
            _isEditing = true;
            ColumnStartedEditing(ComboBox);
            }
        }

        private string _lastText;
        private int _widthMargin;
        private int _heightMargin;
        private CurrencyManager _source;
        private int _rowNum;
        private int _colNum;
        // Old text (if needed to cancel editing.
        private string _oldText;
        private DataGridComboBox _comboBox;
        private bool _isEditing;

        #endregion
    }

}
