/*
 * A combo box placed over a data grid cell for editing: SetDataGrid records the owning grid, an
 * edit-or-navigate flag is kept for the column, and key messages for Enter, the arrow keys and Tab
 * get special handling.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using Dalsadex.WinForms;

namespace Dalsadex.WinForms
{
    [ToolboxItem(false)]
    [DesignTimeVisible(false)]
    public class DataGridComboBox : NComboBox
    {
        DataGrid _dataGrid;
        bool _isInEditOrNavigateMode;

        public DataGridComboBox()
        {
            // Makes the base KeyDown handler open the drop-down list on each key press.
            this.ShowDropDownDuringInput = true;
        }

        public void SetDataGrid(DataGrid parentGrid)
        {
            this._dataGrid = parentGrid;
        }

        public bool IsInEditOrNavigateMode
        {
            get { return _isInEditOrNavigateMode; }
            set { _isInEditOrNavigateMode = value; }
        }

        protected override bool ProcessKeyMessage(ref Message msg)
        {
            switch ((Keys)msg.WParam)
            {
                case Keys.Enter:
                case Keys.Up:
                case Keys.Down:
                    // Raising TextChanged here lets listeners read the current text before the key
                    // is reported as not processed.
                    this.OnTextChanged(EventArgs.Empty);
                    return false;

                case Keys.Left:
                case Keys.Right:
                    return false;

                case Keys.Tab:
                    return true;

                default:
                    return base.ProcessKeyMessage(ref msg);
            }
        }
    }

}
