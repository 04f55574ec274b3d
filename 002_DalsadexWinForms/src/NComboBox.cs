using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Dalsadex.WinForms
{
    [ToolboxBitmap(typeof(System.Windows.Forms.ComboBox))]
    [DefaultEvent("SelectedIndexChanged")]
    [DefaultProperty("Items")]
    public class NComboBox : ComboBox
    {
        #region Fields

        /// <summary>
        /// The menu saved here is put back when DisableEntryNotInList is turned off; it is captured
        /// again each time the flag is turned on.
        /// </summary>
        private ContextMenu _originalMenu;
        private CharacterCasing _characterCasing = CharacterCasing.Normal;
        private bool _autoComplete = true;
        private bool _clearSelection = true;
        private bool _showDropDownDuringInput = false;
        private bool _disableEntryNotInList = false;

        #endregion

        #region Constructors

        public NComboBox()
            : base()
        {
            _originalMenu = ContextMenu;
            KeyPress += AutoCompleteHandler;
            VisibleChanged += NComboBox_HandleClearSelection;
            KeyDown += NComboBox_KeyDown;
        }

        #endregion

        #region Public properties
        /// <summary>
        /// Disable data entry/typing if value is not in list.  Only work if AutoComplete is enabled.
        /// </summary>
        [DefaultValue(false)]
        [Description("Disable data entry/typing if value is not in list.  Only work if AutoComplete is enabled.")]
        [Category("Behavior")]
        public bool DisableEntryNotInList
        {
            get { return _disableEntryNotInList; }
            set
            {
                if (_disableEntryNotInList != value)
                {
                    _disableEntryNotInList = value;
                    if (value)
                    {
                        // Remember the current menu before replacing it, so turning the flag off
                        // restores it rather than leaving the empty placeholder.
                        _originalMenu = ContextMenu;
                        // An empty menu replaces the default edit menu, so a paste cannot be done
                        // from the right-click menu while entry is restricted.
                        base.ContextMenu = new ContextMenu();
                    }
                    else
                        base.ContextMenu = _originalMenu;
                }
            }
        }

        /// <summary>
        /// Indicates control to clear selection if it does not have focus.
        /// </summary>
        [DefaultValue(true)]
        [Description("Indicates control to clear selection if it does not have focus.")]
        [Category("Behavior")]
        public bool ClearSelection
        {
            get { return _clearSelection; }
            set { _clearSelection = value; }
        }

        /// <summary>
        /// Indicates if automatically complete or select list value during input.  Only work with DropDown style.
        /// </summary>
        [DefaultValue(true)]
        [Description("Indicates if automatically complete or select list value during input.  Only work with DropDown style.")]
        [Category("Behavior")]
        public bool AutoComplete
        {
            get { return _autoComplete; }
            set { _autoComplete = value; }
        }

        /// <summary>
        /// Indicates if all characters should be left alone or converted to uppercase or
        /// lowercase.
        /// </summary>
        [DefaultValue(CharacterCasing.Normal)]
        [Description("Indicates if all characters should be left alone or converted to uppercase or lowercase.")]
        [Category("Behavior")]
        public CharacterCasing CharacterCasing
        {
            get { return _characterCasing; }
            set
            {
                if (_characterCasing != value)
                {
                    // Only values defined by the enum are accepted; an undefined cast value throws
                    // before any state changes.
                    if (!Enum.IsDefined(typeof(CharacterCasing), value))
                        throw new InvalidEnumArgumentException("value", (int)value, typeof(CharacterCasing));

                    _characterCasing = value;
                    // The casing style bits are only read when the window is created, so the
                    // handle must be rebuilt for a change to take effect.
                    RecreateHandle();
                }
            }
        }

        /// <summary>
        /// Indicates if the drop down list is shown while typing.
        /// </summary>
        [DefaultValue(false)]
        [Description("Indicates if all characters should be left alone or converted to uppercase or lowercase.")]
        [Category("Behavior")]
        public bool ShowDropDownDuringInput
        {
            get { return _showDropDownDuringInput; }
            set { _showDropDownDuringInput = value; }
        }
        #endregion

        #region Protected properties
        /// <summary>
        /// Override CreateParam item to modify window style of internal edit box if CharacterCasing is specified.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams result = base.CreateParams;

                // Normal adds no style bits, so the edit box keeps whatever casing the user types.
                switch (CharacterCasing)
                {
                    case CharacterCasing.Upper:
                        result.Style |= 0x2000;
                        break;

                    case CharacterCasing.Lower:
                        result.Style |= 0x4000;
                        break;
                }

                return result;
            }
        }
        #endregion

        #region Protected methods
        protected override void WndProc(ref Message m)
        {
            // While entry is restricted, the context-menu message and the Apps key release are
            // swallowed so no menu can be opened by mouse or keyboard.
            if (DisableEntryNotInList)
            {
                if (m.Msg == 0x007b) return;
                if (m.Msg == 0x0101)
                {
                    Keys kc = (Keys)m.WParam.ToInt32();
                    if (kc == Keys.Apps)
                        return;
                }
            }
            base.WndProc(ref m);
        }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Swallows Ctrl+V while entry is restricted, so it never reaches the base handling.
            if (DisableEntryNotInList && keyData == (Keys.Control | Keys.V))
                return true;
            return base.ProcessCmdKey(ref msg, keyData);
        }

        /// <summary>
        /// Handle automatically complete or select list item depend on AutoComplete property.
        /// </summary>
        /// <param name="sender">Object where event handler is attached.</param>
        /// <param name="e">Event arguments.</param>
        protected virtual void AutoCompleteHandler(object sender, KeyPressEventArgs e)
        {
            try
            {
                // Completion runs only for the editable DropDown style; other styles fall through
                // to the selection clearing below.
                if ((AutoComplete) && (DropDownStyle == ComboBoxStyle.DropDown))
                {
                    // Store current edit information.
                    int selectionStart = SelectionStart;
                    string text = Text;

                    // SelectionStart can exceed the text length, so it is clamped before taking
                    // the typed prefix.
                    if (text.Length < selectionStart)
                        selectionStart = text.Length;

                    // Only the text before the caret counts as typed; the selected completion tail
                    // is dropped. Example: text "Apple" with caret at 2 gives prefix "Ap".
                    text = text.Substring(0, selectionStart);

                    string searchString = text;

                    // Append pressed key value only if it is not control character.
                    if (!char.IsControl(e.KeyChar))
                    {
                        // Control characters such as Backspace are not appended, so they only
                        // reselect the current prefix.
                        searchString += e.KeyChar;

                        // First try to search exact item, if not found found nearest one.
                        int index = FindStringExact(searchString);
                        // An exact match wins over a prefix match, so typing "Ap" selects an item
                        // "Ap" before "Apple".
                        if (index == -1)
                            index = FindString(searchString);

                        // If no item it found, simply ignore it.
                        if (index == -1)
                        {
                            // With no match, the key is dropped when entry is restricted;
                            // otherwise the character goes in as typed.
                            if (DisableEntryNotInList)
                                e.Handled = true;
                            return;
                        }

                        // Update edit information and mark this event as handled (avoid text
                        // duplication).
                        Text = GetItemText(Items[index]);
                        // The text is already set from the item, so letting the key through would
                        // type the character a second time.
                        e.Handled = true;
                    }
                    // Select added text.
                    SelectionStart = searchString.Length;
                    // Selecting the completed tail lets the next keystroke overwrite it. Example:
                    // prefix "Ap" in "Apple" selects 3 characters from index 2.
                    SelectionLength = Text.Length - SelectionStart;
                }

                // Called with null arguments because the handler does not use them.
                NComboBox_HandleClearSelection(null, null);
            }
            catch { }
        }
 
        /// <summary>
        /// Show selection or not depend on ClearSelection property value
        /// </summary>
        /// <param name="sender">Object where event handler is attached.</param>
        /// <param name="e">Event arguments.</param>
        protected virtual void NComboBox_HandleClearSelection(object sender, EventArgs e)
        {
            // Selection is only cleared while the control lacks focus, so the highlighted
            // completion stays visible while typing.
            if ((SelectionLength > 0) && (!ContainsFocus) && (_clearSelection))
                SelectionLength = 0;
        }

        /// <summary>
        /// KeyDown event handler to clear SelectedIndex if text is empty.
        /// </summary>
        /// <param name="sender">Object where event handler is attached.</param>
        /// <param name="e">Event arguments.</param>
        protected virtual void NComboBox_KeyDown(object sender, KeyEventArgs e)
        {
            // Fix to make BACKSPACE/DELETE remove selection if all text is selected.
            if ((e.KeyCode.Equals(Keys.Back)) || (e.KeyCode.Equals(Keys.Delete)))
                if ((Text.Length == this.SelectionLength)
                        || ((Text.Length == 1) && ((e.KeyCode.Equals(Keys.Back)) && (SelectionStart == 1)
                            || ((e.KeyCode.Equals(Keys.Delete)) && (SelectionStart == 0)))))
                    this.SelectedIndex = -1;

            // Opens the list on every key press, not only on typing, while the option is on.
            if (this.ShowDropDownDuringInput)
                this.DroppedDown = true;

        }

        #endregion

    }
}
